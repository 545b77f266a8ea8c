' Gradient-based local optimizers built on ClassNonlinearOptimizer: an Adam-style solver and
' variants that differ only in how the descent direction is rescaled, plus a plain descent with
' step halving. Solve evaluates the start point, then repeats: fill dvar_ with CalDiff, negate it,
' rescale it through funNorm_ (Adam family only), and try shrinking steps along it through
' updateDxFun_. Each improving trial is copied into bestVar_ and bestError_. The loop ends after
' eight iterations in a row without improvement, at iterCount_, at stopError_, or when isStop_ is
' set.
Option Explicit On
Imports TalteVio
'梯度优化
Public Class ClassNonOptimizer_Adma
    Inherits ClassNonlinearOptimizer
    Protected alpha_, beta1_, beta2_ As Double
    ''' <summary>
    ''' dv1_ and dv2_ are per-variable running averages over indices 0 to varSize_: first and second
    ''' moments in the Adam variants, squared gradient and squared step in Adadelta. InitDv zeroes
    ''' them at the start of every Solve.
    ''' </summary>
    Protected dv1_(0) As Double
    Protected dv2_(0) As Double
    Protected funNorm_ As Type_TwoVar
    Sub SetParameter(alpha As Double, beta1 As Double, beta2 As Double)
        alpha_ = alpha
        beta1_ = beta1
        beta2_ = beta2
    End Sub
    Sub New()
        type_ = ClassNonlinearOptimizer.SolveType_E.Adam
        ' Solve reaches the update rule only through funNorm_. Each subclass constructor runs
        ' after this one and points it at its own private Norm, so the variants change behaviour
        ' without overriding Solve.
        funNorm_ = AddressOf Norm
    End Sub

    Public Sub Init()
        ReDim dv1_(varSize_)
        ReDim dv2_(varSize_)
        InitSolver()
    End Sub
    Private Sub InitDv()
        ' Arrays are cleared in place when their length still matches the variable vector,
        ' otherwise reallocated; a fresh ReDim is zero-filled, so either branch leaves both
        ' moments at zero.
        If dv1_.Length = bestVar_.Length Then
            For i = 0 To varSize_
                dv1_(i) = 0
                dv2_(i) = 0
            Next
        Else
            ReDim dv1_(varSize_)
            ReDim dv2_(varSize_)
        End If
        If rand_ Is Nothing Then
            ' A fixed seed makes the random sequence repeat from run to run; an existing generator
            ' is kept.
            rand_ = New System.Random(20200426)
        End If
    End Sub
    ''' <summary>
    ''' m = beta1*m + (1-beta1)*g and v = beta2*v + (1-beta2)*g squared, then g becomes m/(1-b1t)
    ''' over sqrt(v/(1-b2t)) + 1e-16. Example with beta1 0.9, beta2 0.999, zero moments, g = -2: m =
    ''' -0.2, v = 0.004, corrected m = -2, corrected v = 4, step = -1, so the first step has unit
    ''' size per component whatever the gradient scale.
    ''' </summary>
    Private Sub Norm(b1t As Double, b2t As Double)
        Dim b1f = 1 - beta1_, b2f = 1 - beta2_
        Dim r1 = 1 / (1.0 - b1t), r2 = 1 / (1.0 - b2t)
        For i = 0 To varSize_
            dv1_(i) = beta1_ * dv1_(i) + b1f * dvar_(i)
            dv2_(i) = beta2_ * dv2_(i) + b2f * dvar_(i) ^ 2
            dvar_(i) = (dv1_(i) * r1) / (Math.Sqrt(dv2_(i) * r2) + 1.0E-16)
        Next
    End Sub

    Public Sub Solve()
        If cloneOther_ Then
            bestOther_.CopyTo(other_)
        End If
        NormVar(bestVar_)
        normFun_.Invoke(bestVar_, data_, other_)
        bestError_ = CalFun(bestVar_)
        If globalError_ > bestError_ Then
            globalError_ = bestError_
        End If
        If bestError_ <= stopError_ Then
            Return
        End If
        CopyAtoB_g(bestVar_, var1_)
        ' B1T and B2T hold beta^t for the bias correction; they start at beta (t = 1) and are
        ' multiplied by beta after each funNorm_ call.
        Dim B1T = beta1_, B2T = beta2_
        Dim lerror As Double, lerror_ As Double, itercount As Integer
        ' Scales the direction by z into dvar2_ and lets updateDxFun_ build and evaluate the trial
        ' point var2_ from var1_. Returns 0 when the stop error is reached, 1 when the trial is no
        ' worse than the best (it becomes the best and the new var1_), 2 when its error differs
        ' from the previous trial's by under 0.001, and 3 otherwise.
        Dim updateDxFun As Func(Of Double, Byte) =
            Function(z As Double) As Byte
                AmulBtoC_g(dvar_, z, dvar2_)
                updateDxFun_(var1_, dvar2_, varMax_, varMax_, varType_, rand_, var2_)
                NormVar(var2_)
                normFun_(var2_, data_, other_)
                lerror_ = CalFun(var2_)
                If lerror_ <= bestError_ Then
                    bestError_ = lerror_
                    CopyAtoB_g(var2_, bestVar_)
                    If cloneOther_ Then
                        other_.CopyTo(bestOther_)
                    End If
                    If bestError_ <= stopError_ Then
                        Return 0
                    End If
                    If bestError_ <= globalError_ Then
                        globalError_ = bestError_
                    End If
                    CopyAtoB_g(var2_, var1_)
                    ' Resetting the captured loop counter grants eight more outer iterations after
                    ' each improvement.
                    itercount = 0
                    Return 1
                ElseIf Math.Abs(lerror_ - lerror) < 0.001 Then
                    Return 2
                Else
                    Return 3
                End If
            End Function
        InitDv()

        iter_ = 0
        For itercount = 1 To 8
            iter_ += 1
            ' iter_ is never reset by itercount, so iterCount_ bounds the total number of
            ' iterations.
            If iter_ >= iterCount_ OrElse isStop_ Then
                Exit For
            End If
            CalDiff(var1_, dvar_)
            If Not NormNAN(dvar_) Then
                Exit For
            End If
            ' The direction is negated before rescaling so that trial steps move against the
            ' values CalDiff wrote.
            AmulBtoC_g(dvar_, -1.0, dvar_)
            funNorm_(B1T, B2T)
            B1T *= beta1_
            B2T *= beta2_
            'update
            lerror = 1.0E+300
            Dim t As Double = alpha_, result_code As Byte = 0
            ' Trials use alpha_, alpha_/2, down to alpha_/2^15. A worse trial (code 3) records its
            ' error and halves the step, codes 1 and 2 end the search, and code 0 ends Solve.
            For ils = 1 To 16
                result_code = updateDxFun(t)
                If result_code = 0 Then
                    Return
                ElseIf result_code = 1 Then
                    Exit For
                ElseIf result_code = 2 Then
                    Exit For
                End If
                lerror = lerror_
                t = t / 2.0
            Next
            ' When no trial improved, a fixed step of 0.8 is tried once more; only reaching the
            ' stop error there ends the loop.
            If result_code <> 1 AndAlso updateDxFun(0.8) = 0 Then
                Exit For
            End If
            ' var1_ takes the last trial point even when it was worse, so the next iteration
            ' starts elsewhere while bestVar_ keeps the best point.
            CopyAtoB_g(var2_, var1_)
        Next
    End Sub

End Class
Public Class ClassNonOptimizer_RAdma
    Inherits ClassNonOptimizer_Adma
    Private rinf_ As Double = 0
    Sub New()
        type_ = ClassNonlinearOptimizer.SolveType_E.RAdam
        funNorm_ = AddressOf Norm
    End Sub
    Private Sub Norm(b1t As Double, b2t As Double)
        If iter_ < 2 Then
            ' rinf_ = 2/(1-beta2) - 1 is set on the first iteration of each Solve, since iter_
            ' restarts at 0.
            rinf_ = 2 / (1 - beta2_) - 1
        End If
        Dim b1f = 1 - beta1_, b2f = 1 - beta2_
        Dim r1 = 1 / (1.0 - b1t), r2 = 1 / (1.0 - b2t)
        For i = 0 To varSize_
            dv1_(i) = beta1_ * dv1_(i) + b1f * dvar_(i)
            dv2_(i) = beta2_ * dv2_(i) + b2f * dvar_(i) ^ 2
        Next
        ' pt = rinf_ - 2*t*beta2^t/(1-beta2^t) with t = iter_. For beta2 0.999 at t = 1: rinf_ =
        ' 1999, pt = 1999 - 1998 = 1, so early iterations take the momentum-only branch until pt
        ' exceeds 4.
        Dim pt = rinf_ - 2 * iter_ * b2t * r2

        If pt > 4 Then
            Dim rt = Math.Sqrt((pt - 4) * (pt - 2) * rinf_ / ((rinf_ - 4) * (rinf_ - 2) * pt))
            For i = 0 To varSize_
                dvar_(i) = rt * dv1_(i) * r1 / Math.Sqrt(dv2_(i) * r2 + 1.0E-16)
            Next
        Else
            For i = 0 To varSize_
                dvar_(i) = dv1_(i) * r1
            Next
        End If
    End Sub
End Class
Public Class ClassNonOptimizer_Nadam
    Inherits ClassNonOptimizer_Adma
    Sub New()
        type_ = ClassNonlinearOptimizer.SolveType_E.NAdam
        funNorm_ = AddressOf Norm
    End Sub
    Private Sub Norm(b1t As Double, b2t As Double)
        Dim b1f = 1 - beta1_, b2f = 1 - beta2_
        Dim r1 = 1 / (1.0 - b1t), r2 = 1 / (1.0 - b2t)
        For i = 0 To varSize_
            dv1_(i) = beta1_ * dv1_(i) + b1f * dvar_(i)
            dv2_(i) = beta2_ * dv2_(i) + b2f * dvar_(i) ^ 2
            ' The numerator looks one momentum step ahead, beta1*m + (1-beta1)*g, instead of using
            ' m alone.
            dvar_(i) = (dv1_(i) * beta1_ + b1f * dvar_(i)) * r1 / (Math.Sqrt(dv2_(i) * r2) + 1.0E-16)
        Next

    End Sub
End Class
Public Class ClassNonOptimizer_AMSGrad
    Inherits ClassNonOptimizer_Adma
    Sub New()
        type_ = ClassNonlinearOptimizer.SolveType_E.AMSGrad
        funNorm_ = AddressOf Norm
    End Sub
    ''' <summary>
    ''' vt_ is a single maximum shared by all components and kept across iterations and Solve calls.
    ''' Only Norm changes it, and only upward, so sqrtvt_ never shrinks.
    ''' </summary>
    Dim vt_ As Double = 0
    Dim sqrtvt_ As Double = 1.0E-16
    ''' <summary>
    ''' No bias correction is applied here, so b1t and b2t are not read.
    ''' </summary>
    Private Sub Norm(b1t As Double, b2t As Double)
        Dim b1f = 1 - beta1_, b2f = 1 - beta2_
        For i = 0 To varSize_
            dv1_(i) = beta1_ * dv1_(i) + b1f * dvar_(i)
            dv2_(i) = beta2_ * dv2_(i) + b2f * dvar_(i) ^ 2
            If vt_ < dv2_(i) Then
                vt_ = dv2_(i)
                sqrtvt_ = Math.Sqrt(vt_)
            End If
            dvar_(i) = dv1_(i) / sqrtvt_
        Next
    End Sub
End Class
Public Class ClassNonOptimizer_Adadelta
    Inherits ClassNonOptimizer_Adma
    Sub New()
        type_ = ClassNonlinearOptimizer.SolveType_E.Adadelta
        funNorm_ = AddressOf Norm
    End Sub
    Public predx_(0) As Double
    Private Sub Norm(b1t As Double, b2t As Double)
        Dim b1f = 1 - beta1_
        For i = 0 To varSize_
            dv1_(i) = beta1_ * dv1_(i) + b1f * dvar_(i) * dvar_(i) '累加梯度^2
            ' With no step history yet but a gradient history above 1e-5, dv2_ is seeded with
            ' dv1_/16, for which sqrt(dv2_/dv1_) = 0.25, the same factor applied to this step.
            ' Example with beta1 0.9 and g = -2: dv1_ = 0.4, dv2_ = 0.025, step -0.5.
            If dv2_(i) < 1.0E-16 And dv1_(i) > 0.00001 Then
                dv2_(i) = dv1_(i) / 16 'dx
                dvar_(i) *= 0.25
            Else
                dvar_(i) *= Math.Sqrt(dv2_(i) / (dv1_(i) + 1.0E-16)) '学习率 调整梯度
            End If
            ' The squared step is averaged after scaling, so the next ratio uses the steps
            ' actually taken.
            dv2_(i) = beta2_ * dv2_(i) + (1 - beta2_) * dvar_(i) ^ 2 '累加dx^2
        Next

    End Sub
End Class
''' <summary>
''' Same search loop as the Adam solver, but it steps along the raw negated direction with no moment
''' state.
''' </summary>
Public Class ClassNonOptimizer_Dx_ZoomGD
    Inherits ClassNonlinearOptimizer
    Sub New()
        type_ = ClassNonlinearOptimizer.SolveType_E.GradNoEqu
    End Sub

    Public Sub Init()
        InitSolver()
    End Sub
    Public Sub Solve()
        If cloneOther_ Then
            bestOther_.CopyTo(other_)
        End If
        NormVar(bestVar_)
        normFun_.Invoke(bestVar_, data_, other_)
        bestError_ = CalFun(bestVar_)
        If globalError_ > bestError_ Then
            globalError_ = bestError_
        End If
        If bestError_ <= stopError_ Then
            Return
        End If
        CopyAtoB_g(bestVar_, var1_)
        Dim lerror As Double, lerror_ As Double, itercount As Integer
        Dim updateDxFun As Func(Of Double, Byte) =
            Function(z As Double) As Byte
                AmulBtoC_g(dvar_, z, dvar2_)
                updateDxFun_(var1_, dvar2_, varMax_, varMax_, varType_, rand_, var2_)
                NormVar(var2_)
                normFun_(var2_, data_, other_)
                lerror_ = CalFun(var2_)
                If lerror_ <= bestError_ Then
                    bestError_ = lerror_
                    CopyAtoB_g(var2_, bestVar_)
                    If cloneOther_ Then
                        other_.CopyTo(bestOther_)
                    End If
                    If bestError_ <= stopError_ Then
                        Return 0
                    End If
                    If bestError_ <= globalError_ Then
                        globalError_ = bestError_
                    End If
                    CopyAtoB_g(var2_, var1_)
                    itercount = 0
                    Return 1
                ElseIf Math.Abs(lerror_ - lerror) < 0.001 Then
                    Return 2
                Else
                    Return 3
                End If
            End Function
        iter_ = 0
        For itercount = 1 To 8
            iter_ += 1
            If iter_ >= iterCount_ OrElse isStop_ Then
                Exit For
            End If
            CalDiff(var1_, dvar_)
            If Not NormNAN(dvar_) Then
                Exit For
            End If
            AmulBtoC_g(dvar_, -1.0, dvar_)
            'update
            lerror = 1.0E+300
            ' Trial steps start at 8 and halve up to 15 times, down to 8/2^15, about 0.000244.
            Dim t As Double = 8, result_code As Byte = 0
            For ils = 1 To 16
                result_code = updateDxFun(t)
                If result_code = 0 Then
                    Return
                ElseIf result_code = 1 Then
                    Exit For
                ElseIf result_code = 2 Then
                    Exit For
                End If
                lerror = lerror_
                t = t / 2.0
            Next
            If result_code <> 1 AndAlso updateDxFun(0.8) = 0 Then
                Exit For
            End If
            CopyAtoB_g(var2_, var1_)
        Next
    End Sub
End Class
