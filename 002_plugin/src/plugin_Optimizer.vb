''' <summary>
''' Provides four per-coordinate rules that turn a gradient into a step, a driver that trains a
''' CalNet by sampled gradient steps with backtracking, and a Newton-type solver built on a dense
''' base class. Each rule is configured with SetVar and sized with Init, then called once per
''' iteration with UpdateDx, which overwrites the gradient array in place with the step to take.
''' Their moment arrays persist between calls, so Init must come before the first step. NetOptimizer
''' holds one rule untyped and calls it late-bound from Run, which also keeps the best variables
''' seen and writes them back at the end.
''' </summary>
Public Class OptimizerMethodByAdam
    Private beta1_ As Double
    Private beta2_ As Double
    Private alpha_ As Double
    ''' <summary>
    ''' Holds beta1 raised to the number of UpdateDx calls since Init; together with beta2t_ it
    ''' gives the bias corrections 1/(1-beta^t).
    ''' </summary>
    Private beat1t_ As Double
    Private beta2t_ As Double
    ''' <summary>
    ''' A one-element placeholder until Init resizes it; UpdateDx loops over v1_.Length, so dx needs
    ''' at least that many entries.
    ''' </summary>
    Private v1_() As Double = New Double(0) {}
    Private v2_() As Double = New Double(0) {}
    ''' <summary>
    ''' Resets both decay products to 1, and ReDim without Preserve zeroes both moment arrays; n is
    ''' the number of variables.
    ''' </summary>
    Public Sub Init(n As Integer)
        beat1t_ = 1.0
        beta2t_ = 1.0
        ReDim v1_(n - 1)
        ReDim v2_(n - 1)
    End Sub
    ''' <summary>
    ''' Rejects decay rates outside [0,1) and leaves the earlier values untouched; alpha is not
    ''' range-checked.
    ''' </summary>
    Public Function SetVar(beta1 As Double, beta2 As Double, alpha As Double) As Boolean
        If beta2 >= 1.0 Or beta2 < 0.0 Then
            Return False
        End If
        If beta1 >= 1.0 Or beta1 < 0.0 Then
            Return False
        End If

        beta1_ = beta1
        beta2_ = beta2
        alpha_ = alpha
        Return True
    End Function

    Public Sub UpdateDx(ByRef dx() As Double)
        Dim iend As Integer = v1_.Length - 1
        ' The powers advance before use, so the first call uses t=1; with beta1=0.9, b1 becomes
        ' 10, undoing the 0.1 weight on the first gradient.
        beat1t_ *= beta1_
        beta2t_ *= beta2_
        Dim v1b As Double = 1.0 - beta1_
        Dim v2b As Double = 1.0 - beta2_
        For i As Integer = 0 To iend
            v1_(i) = beta1_ * v1_(i) + v1b * dx(i)
            v2_(i) = beta2_ * v2_(i) + v2b * dx(i) * dx(i)
        Next
        Dim b1 As Double = 1.0 / (1.0 - beat1t_)
        Dim b2 As Double = 1.0 / (1.0 - beta2t_)
        For i As Integer = 0 To iend
            ' Step is alpha*m/(sqrt(v)+1e-12) after bias correction; on the first call m equals g
            ' and v equals g squared, so each nonzero coordinate moves by about alpha*sign(g), and
            ' the epsilon keeps zero-gradient coordinates at 0 instead of NaN.
            dx(i) = alpha_ * v1_(i) * b1 / (System.Math.Sqrt(v2_(i) * b2) + 0.000000000001)
        Next
    End Sub
End Class

Public Class OptimizerMethodByAdaMax
    Private beta1_ As Double
    Private beta2_ As Double
    Private alpha_ As Double
    Private beat1t_ As Double
    Private beta2t_ As Double
    Private v1_() As Double = New Double(0) {}
    Private v2_() As Double = New Double(0) {}

    Public Sub Init(n As Integer)
        beat1t_ = 1.0
        beta2t_ = 1.0
        ReDim v1_(n - 1)
        ReDim v2_(n - 1)
    End Sub

    ''' <summary>
    ''' Declared without a return type, so the Boolean comes back as Object.
    ''' </summary>
    Public Function SetVar(beta1 As Double, beta2 As Double, alpha As Double)
        If beta2 >= 1.0 Or beta2 < 0.0 Then
            Return False
        End If
        If beta1 >= 1.0 Or beta1 < 0.0 Then
            Return False
        End If

        beta1_ = beta1
        beta2_ = beta2
        alpha_ = alpha
        Return True
    End Function

    Public Sub UpdateDx(ByRef dx() As Double)
        Dim iend As Integer = v1_.Length - 1
        beat1t_ *= beta1_
        beta2t_ *= beta2_
        Dim v1b As Double = 1.0 - beta1_
        Dim v2b As Double = 1.0 - beta2_
        For i As Integer = 0 To iend
            v1_(i) = beta1_ * v1_(i) + v1b * dx(i)
            ' The second moment is a decaying maximum of |g|, not an average of squares.
            v2_(i) = System.Math.Max(beta2_ * v2_(i), System.Math.Abs(dx(i)))
        Next
        Dim b1 As Double = 1.0 / (1.0 - beat1t_)
        Dim b2 As Double = 1.0 / (1.0 - beta2t_)
        For i As Integer = 0 To iend
            ' No bias correction is applied to the max term; on the first call v1*b1 equals g and
            ' v2 equals |g|, giving a step of about alpha*sign(g).
            dx(i) = alpha_ * v1_(i) * b1 / (v2_(i) + 0.000000000001)
        Next
    End Sub
End Class

Public Class OptimizerMethodByNadam
    Private beta1_ As Double
    Private beta2_ As Double
    Private alpha_ As Double
    Private beat1t_ As Double
    Private beta2t_ As Double
    Private v1_() As Double = New Double(0) {}
    Private v2_() As Double = New Double(0) {}

    Public Sub Init(n As Integer)
        beat1t_ = 1.0
        beta2t_ = 1.0
        ReDim v1_(n - 1)
        ReDim v2_(n - 1)
    End Sub

    Public Function SetVar(beta1 As Double, beta2 As Double, alpha As Double)
        If beta2 >= 1.0 Or beta2 < 0.0 Then
            Return False
        End If
        If beta1 >= 1.0 Or beta1 < 0.0 Then
            Return False
        End If
        beta1_ = beta1
        beta2_ = beta2
        alpha_ = alpha
        Return True
    End Function

    Public Sub UpdateDx(ByRef dx() As Double)
        Dim iend As Integer = v1_.Length - 1
        beat1t_ *= beta1_
        beta2t_ *= beta2_
        Dim v1b As Double = 1.0 - beta1_
        Dim v2b As Double = 1.0 - beta2_
        For i As Integer = 0 To iend
            v1_(i) = beta1_ * v1_(i) + v1b * dx(i)
            v2_(i) = beta2_ * v2_(i) + v2b * dx(i) * dx(i)
        Next
        Dim b1 As Double = 1.0 / (1.0 - beat1t_)
        Dim b2 As Double = 1.0 / (1.0 - beta2t_)
        For i As Integer = 0 To iend
            ' dx(i) is still the raw gradient here; the numerator blends the updated momentum with
            ' the current gradient once more before the same corrections.
            dx(i) = alpha_ * (beta1_ * v1_(i) + v1b * dx(i)) * b1 / (System.Math.Sqrt(v2_(i) * b2) + 0.000000000001)
        Next
    End Sub
End Class

Public Class OptimizerMethodByAdadelta
    Private beta1_ As Double
    Private beta2_ As Double
    Private alpha_ As Double
    Private v1_() As Double = New Double(0) {}
    Private v2_() As Double = New Double(0) {}
    ''' <summary>
    ''' Marks that the next UpdateDx is the first since Init, which needs its own seeding branch.
    ''' </summary>
    Private isFirst_ As Boolean
    Public Sub Init(n As Integer)
        isFirst_ = True
        ReDim v1_(n - 1)
        ReDim v2_(n - 1)
    End Sub

    Public Function SetVar(beta1 As Double, beta2 As Double, alpha As Double)
        If beta2 >= 1.0 Or beta2 < 0.0 Then
            Return False
        End If
        If beta1 >= 1.0 Or beta1 < 0.0 Then
            Return False
        End If
        beta1_ = beta1
        beta2_ = beta2
        alpha_ = alpha
        Return True
    End Function

    Public Sub UpdateDx(ByRef dx() As Double)
        Dim iend As Integer = v1_.Length - 1
        Dim vb1 As Double = 1.0 - beta1_
        Dim vb2 As Double = 1.0 - beta2_
        ' The first call has no step history, so it takes a plain alpha*g step and seeds v1 from
        ' the squared gradient and v2 from the squared step.
        If isFirst_ Then
            isFirst_ = False
            For i As Integer = 0 To iend
                v1_(i) = vb1 * dx(i) * dx(i)
                dx(i) = alpha_ * dx(i)
                v2_(i) = vb2 * dx(i) * dx(i)
            Next
            Return
        End If

        For i As Integer = 0 To iend
            v1_(i) = beta1_ * v1_(i) + vb1 * dx(i) * dx(i)
            ' Scales g by alpha*sqrt(v2/v1), the ratio of the running squared steps to the running
            ' squared gradients; the 1e-12 on both sides keeps the ratio finite when either is
            ' zero.
            dx(i) = (alpha_ * System.Math.Sqrt((v2_(i) + 0.000000000001) / (v1_(i) + 0.000000000001))) * dx(i)
            ' Must follow the line above, since v2 averages the step just computed rather than the
            ' gradient.
            v2_(i) = beta2_ * v2_(i) + vb2 * dx(i) * dx(i)
        Next
    End Sub
End Class

Public Class NetOptimizer
    Private net_ As CalNet = Nothing

    Private optLimitError_ As Double
    Private optLimitNum_ As Integer
    ''' <summary>
    ''' Stays -1 until Init succeeds; it holds the last variable index, one less than the count.
    ''' </summary>
    Private optVarNum_ As Integer = -1
    Private optBatchNum_ As Integer = -1
    Private isStop_ As Boolean
    Private dataX_(,) As Double = New Double(0, 0) {}
    Private dataY_(,) As Double = New Double(0, 0) {}

    Private currentIter_ As Integer
    Private currentMinError_ As Double

    Private isRun_ As Boolean = False

    ''' <summary>
    ''' Untyped, so any object with Init(Integer) and UpdateDx(array) can be used, resolved
    ''' late-bound at run time.
    ''' </summary>
    Private solveOptimizer_
    Public Sub SetOptMethod(ByRef obj)
        solveOptimizer_ = obj
    End Sub
    Public Sub SetWork(ByRef net As CalNet)
        net_ = net
    End Sub

    ''' <summary>
    ''' Returns -1 when there is no network or InitOpt reports -1, 0 when there are no variables,
    ''' otherwise 1.
    ''' </summary>
    Public Function Init() As Integer
        If net_ Is Nothing Then
            Return -1
        End If
        Dim n As Integer = net_.InitOpt()
        If n = -1 Then
            Return -1
        End If
        If n = 0 Then
            Return 0
        End If
        optVarNum_ = n - 1
        Return 1
    End Function

    ''' <summary>
    ''' Only the row counts are compared; column shapes are left to the network.
    ''' </summary>
    Public Function SetData(ByRef x(,) As Double, ByRef y(,) As Double) As Boolean
        If x.GetLength(0) <> y.GetLength(0) Then
            Return False
        End If

        dataX_ = x
        dataY_ = y
        Return True
    End Function
    Public Sub SetOptimizerVar(error2 As Double, iterNum As Integer, batchNum As Integer)
        optLimitError_ = error2
        optLimitNum_ = iterNum
        optBatchNum_ = batchNum
    End Sub
    ''' <summary>
    ''' Sums the per-row error over every row; a NaN total becomes 1e200 because comparisons with
    ''' NaN are always false and would otherwise never rank it as worse.
    ''' </summary>
    Private Function CalFun() As Double
        Dim iend As Integer = dataX_.GetLength(0) - 1
        Dim sum As Double = 0.0
        For i As Integer = 0 To iend
            sum += net_.GetError(dataX_, dataY_, i)
        Next
        If System.Double.IsNaN(sum) Then
            Return 1.0E+200
        End If
        Return sum
    End Function

    Private Function SubDx(ByRef dx() As Double) As Double
        net_.SubDx(dx)
        Return CalFun()
    End Function

    Private Function AddDx(ByRef dx() As Double) As Double
        net_.AddDx(dx)
        Return CalFun()
    End Function
    ''' <summary>
    ''' Zeroes the network's accumulated gradient, then adds optBatchNum_+1 rows drawn with
    ''' replacement, since the Next upper bound is exclusive.
    ''' </summary>
    Private Sub CalDx(ByRef dx() As Double, ByRef r As System.Random)
        net_.SetOptDxZero()
        Dim iend As Integer = dataX_.GetLength(0) - 1
        For i As Integer = 0 To optBatchNum_
            net_.CalDiff(dataX_, dataY_, r.Next(0, iend + 1))
        Next
        net_.GetOptDx(dx)
        ' Scales by 1/(2*optBatchNum_); a batch setting of 10 gives 0.05, before the rule converts
        ' the gradient into a step.
        Dim n As Double = 1.0 / (optBatchNum_ + optBatchNum_)
        iend = dx.Length - 1
        For i As Integer = 0 To iend
            dx(i) *= n
        Next
        solveOptimizer_.UpdateDx(dx)
    End Sub


    Public Sub MulX(ByRef x() As Double, ByVal a As Double)
        For i As Integer = 0 To x.Length - 1
            x(i) *= a
        Next
    End Sub
    Private Function NormSquared(ByRef x() As Double) As Double
        Dim normSq As Double = 0.0
        For Each xi As Double In x
            normSq += xi * xi
        Next
        Return normSq
    End Function
    ''' <summary>
    ''' Returns False only when a run is already active; a stopped or finished run returns True.
    ''' </summary>
    Public Function Run() As Boolean
        If isRun_ Then
            Return False
        End If

        isStop_ = False
        isRun_ = True
        Try

        currentIter_ = 0
        currentMinError_ = 1.0E+300

        ' Threshold on the squared step norm, equal to (1e-8)^2 times the variable count, so
        ' backtracking ends once the RMS step component is about 1e-8.
        Dim efficError As Double = (Math.Pow(0.00000001, 2.0) * (optVarNum_ + 1))
        ' Reset on every improvement and checked against 64 right after each increment, so the
        ' Byte never goes past 65.
        Dim lineSearchFailures As Byte = 0
        Dim bestError, newError As Double
        Dim origin_(0), dx_(0) As Double
        Dim rand As New System.Random(System.Environment.TickCount)
        ReDim origin_(optVarNum_)
        ReDim dx_(optVarNum_)

        solveOptimizer_.Init(optVarNum_ + 1)

        ' origin_ always holds the best variables seen so far; the network itself may drift away
        ' from them during backtracking.
        net_.GetOptVar(origin_)

        currentMinError_ = CalFun()

        For currentIter_ = 1 To optLimitNum_
            If isStop_ Or currentMinError_ <= optLimitError_ Then
                Exit For
            End If

            CalDx(dx_, rand)

            ' The full step subtracts dx from the current variables.
            bestError = SubDx(dx_)  ' try decreasing objective
            If bestError <= currentMinError_ Then
                currentMinError_ = bestError
                net_.GetOptVar(origin_)
                lineSearchFailures = 0
            Else
                ' backtracking line search
                Dim normSq As Double = NormSquared(dx_)
                For lineIter As Integer = 1 To 16
                    ' Quartering tracks the squared norm of the halved dx without recomputing it.
                    normSq *= 0.25
                    If normSq < efficError Then
                        Exit For
                    End If

                    MulX(dx_, 0.5)  ' steplength 1/2

                    ' try decreasing objective
                    newError = AddDx(dx_)

                    ' stop at local minimum
                    If newError > bestError Then
                        ' Error rose while retreating, so the previous point was lower; the
                        ' network stays here and the next iteration continues from it.
                        Exit For
                    End If

                    ' record best if new minimum
                    If newError <= currentMinError_ Then
                        currentMinError_ = newError
                        net_.GetOptVar(origin_)
                        lineSearchFailures = 0
                        ' A negative marker tells the check after the loop that this iteration
                        ' improved.
                        bestError = -1.0 ' suppress failure count increment
                        Exit For
                    End If

                    bestError = newError
                Next
                ' More than 64 consecutive iterations without a new minimum end the run.
                If bestError >= 0.0 Then
                    lineSearchFailures += 1
                    If lineSearchFailures > 64 Then
                        Exit For
                    End If
                End If
            End If
        Next

        ' Writes back the best variables, not the last ones tried.
        net_.SetOptVar(origin_)
        Finally
            ' Clears the flag even when an exception escapes, so Run can be called again.
            isRun_ = False
        End Try
        Return True
    End Function

    Public Function IsRun() As Boolean
        Return isRun_
    End Function
    Public Sub StopRun()
        ' Checked only at the top of each outer iteration, so the current step and its
        ' backtracking finish first.
        isStop_ = True
    End Sub
    Public Function GetCurrentIter() As Integer
        Return currentIter_
    End Function
    Public Function GetCurrentError() As Double
        Return currentMinError_
    End Function
End Class

Public Class ClassNonOptimizer_Newton
    Inherits ClassNonOptimizer_Dense

    Sub New()
        ' Sets the solve type that the inherited machinery reads.
        Me.type_ = ClassNonlinearOptimizer.SolveType_E.Grad
    End Sub

    Public Sub Init()
        Me.InitSolver()
        Me.InitLLTSize()
    End Sub

    Public Sub Solve()
        ' linecal(z) scales the direction by z, lets updateDxFun_ build a candidate in var2_ from
        ' var1_, normalizes it, and returns its error.
        Dim linecal As Func(Of Double, Double) = Function(z)
                                                     AmulBtoC_g(Me.dvar_, z, Me.dvar2_)
                                                     Me.updateDxFun_(Me.var1_, Me.dvar2_, Me.varMax_, Me.varMin_, Me.varType_, Me.rand_, Me.var2_)
                                                     NormVar(Me.var2_)
                                                     Me.normFun_(Me.var2_, Me.data_, Me.other_)
                                                     Return Me.CalFun(Me.var2_)
                                                 End Function

        Me.iter_ = 1
        Me.bestError_ = Me.CalFun(Me.bestVar_)
        If Me.bestError_ <= Me.stopError_ Then
            Me.globalError_ = Me.bestError_
            Return
        End If
        ' A fixed seed is used when no generator was supplied, so repeated runs draw the same
        ' numbers.
        If Me.rand_ Is Nothing Then Me.rand_ = New Random(20200426)

        CopyAtoB_g(Me.bestVar_, Me.var1_)

        Dim v1 As Double = 0
        Dim v2 As Double
        Dim i As Integer = 0

        Do
            If Me.iter_ > Me.iterCount_ Then Exit Do
            If Me.isStop_ Then Exit Do
            Me.iter_ += 1
            Me.CalDiff(Me.var1_, Me.jacobiJ_)
            ' Zero damping makes the LLT solve undamped for this method.
            Me.damp_ = 0.0
            Me.SolvedVarByLLT(Me.f_)
            ' Stops when the largest component of the solved direction falls below efficError_.
            If Me.MaxNorm(Me.dvar_) < Me.efficError_ Then Exit Do
            ' Negates the solved direction in place before it is tried as a step.
            Me.AmulBtoC_g(Me.dvar_, -1.0, Me.dvar_)

            v1 = linecal(1.0)
            If v1 < Me.bestError_ Then
' Shared acceptance path, also reached by GoTo from the scaled tries below; i is reset because the
' error improved.
Update_Sign:
                i = 0
                Me.bestError_ = v1
                Me.CopyAtoB_g(Me.var2_, Me.bestVar_)
                If Me.globalError_ > v1 Then Me.globalError_ = v1
                If Me.bestError_ <= Me.stopError_ Then Exit Do
                Me.CopyAtoB_g(Me.var2_, Me.var1_)
            Else
                ' Tries scales 2.56, 1.28, and so on; the twelfth and last is 2.56/2048 = 0.00125.
                v2 = 2.56
                For j = 1 To 12
                    v1 = linecal(v2)
                    If v1 < Me.bestError_ Then
                        GoTo Update_Sign
                    End If
                    If Me.isStop_ Then Exit Do
                    v2 /= 2
                Next
                ' When no scale improves, the full step is taken anyway so the search can move on,
                ' while bestVar_ keeps the best point.
                linecal(1.0)
                Me.CopyAtoB_g(Me.var2_, Me.var1_)

            End If

            ' After an improvement i becomes 1 here, so eight more non-improving iterations in a
            ' row end the loop.
            i += 1
            If i > 8 Then Exit Do
        Loop
    End Sub
End Class
