''' <summary>
''' A derived optimizer (from ClassNonlinearOptimizer) utilized the Dog-Leg method to solve Non-Linear equations.
''' </summary>
''' <remarks>
''' <para>Maybe there is some problems in its block function.</para>
''' </remarks>
Public Class ClassNonOptimizer_DogLeg : Inherits ClassNonOptimizer_Dense

    Dim g_() As Double = New Double(0) {}, alpha_ As Double, beta_ As Double, thres_ As Double

    Public Sub New()
        type_ = ClassNonlinearOptimizer.SolveType_E.DogLeg
    End Sub

    Public Sub Init()
        InitSolver()
        InitLLTSize()

        ' Init must run after varSize_ is set and before Solve, since g_ needs varSize_ + 1
        ' entries.
        ReDim g_(varSize_)
    End Sub

    ''' <summary>
    ''' Builds g_ = J^T f; rows of jacobiJ_ are equations and columns are variables 0 to varSize_.
    ''' </summary>
    Private Sub Calg()
        Dim dim1 As Integer
        Dim tempvalue As Double
        dim1 = f_.Length - 1

        For i As Integer = 0 To varSize_
            tempvalue = 0
            For j As Integer = 0 To dim1
                tempvalue = tempvalue + jacobiJ_(j, i) * f_(j)
            Next
            g_(i) = tempvalue
        Next

    End Sub
    Private Sub CalAlpha()
        Dim tempsum As Double, dim1 As Integer
        Dim tempvalue As Double
        dim1 = f_.Length - 1
        tempsum = 0
        For i As Integer = 0 To dim1
            tempvalue = 0
            For j As Integer = 0 To varSize_
                tempvalue = tempvalue + jacobiJ_(i, j) * g_(j)
            Next
            tempsum = tempsum + tempvalue * tempvalue
        Next

        ' Steepest-descent length |g|^2 / |J g|^2; 1e-16 keeps it finite when J g is zero.
        alpha_ = SquaredNorm(g_) / (tempsum + 0.0000000000000001)
    End Sub
    Private Sub CalBeta()

        Dim tempvalue As Double

        Dim ctp As Double, ctnp As Double, ctnn As Double
        Dim tempalpha As Double, tempvalue_p As Double, tempsum As Double


        tempvalue = 0
        ctnp = 0
        ctnn = 0

        tempalpha = alpha_
        For i As Integer = 0 To varSize_
            tempvalue_p = tempalpha * g_(i)
            ctp = tempvalue_p * tempvalue_p
            ctnp = ctnp + ctp
            ctnn = ctnn + tempvalue_p * (dvar_(i) + tempvalue_p)
            tempsum = tempsum + (dvar_(i) + tempvalue_p) ^ 2
        Next

        ' beta_ is the root of the quadratic that makes the blended step exactly thres_ long;
        ' ctnp, ctnn and tempsum are its coefficients.
        tempvalue = Math.Sqrt(ctnn * ctnn + tempsum * (Math.Pow(thres_, 2) - ctnp))

        If ctnn >= 0 Then
            beta_ = (tempvalue + ctnn) / (tempsum + 0.0000000000000001)
        Else
            ' Same root as the branch above, rewritten as (thres^2 - ctnp) / (sqrt - ctnn) so that
            ' a negative ctnn adds instead of cancelling.
            beta_ = (Math.Pow(thres_, 2) - ctnp) / (tempvalue - ctnn)
        End If




    End Sub
    Private Sub CalDx()
        Dim v1 As Double


        v1 = SquaredNorm(dvar_)
        ' The step from SolvedVarByLLT already lies inside the radius and is kept unchanged.
        If v1 < (thres_ * thres_) Then
            Return
        End If

        Dim tempsum As Double, leng As Double, tempalpha As Double, tempvalue_p As Double
        tempsum = SquaredNorm(g_)

        leng = (Math.Pow(alpha_, 2)) * tempsum
        If leng >= (thres_ * thres_) Then
            ' Gradient step scaled to exactly thres_ in length, with the sign of -alpha_; 1e-16
            ' avoids division by zero when g_ is zero.
            AmulBtoC_g(g_, (-1.0 * alpha_ * thres_) / (Math.Abs(alpha_) * (Math.Sqrt(tempsum)) + 0.0000000000000001), dvar_)
        Else
            tempalpha = alpha_
            CalBeta()
            For i As Integer = 0 To varSize_
                tempvalue_p = tempalpha * g_(i)
                dvar_(i) = beta_ * (dvar_(i) + tempvalue_p) - tempvalue_p
            Next
        End If

    End Sub
    ''' <summary>
    ''' Solve the problem through Dog-Leg method.
    ''' </summary>
    Public Sub Solve()
        ' Fixed seed, so repeated solves pass the same random sequence to updateDxFun_.
        If rand_ Is Nothing Then rand_ = New System.Random(20200426)
        If cloneOther_ Then bestOther_.CopyTo(other_)

        Dim predictedError As Double, currentError As Double, iterValue As Double
        Dim thres2 As Double
        ' Initial radius; varSize_ is the last index, so three variables give 20000.
        thres_ = Math.Max(varSize_, 1) * (10000)
        iter_ = 1
        NormVar(bestVar_)

        normFun_(bestVar_, data_, other_)
        bestError_ = CalFun(bestVar_)
        If globalError_ > bestError_ Then
            globalError_ = bestError_
        End If

        If bestError_ <= stopError_ Then
            Return
        End If

        CopyAtoB_g(bestVar_, var1_)
        currentError = bestError_

        ' Step-size stop threshold, relative to the current point and squared to match
        ' SquaredNorm; it is 0 when var1_ is all zeros.
        thres2 = SquaredNorm(var1_) * efficError_

        Dim counter As Integer = 0
        Do While Not (iter_ > iterCount_ Or isStop_)

            iter_ += 1
            CalDiff(var1_, jacobiJ_)
            Calg()
            If MaxNorm(g_) < efficError_ Then
                Exit Do
            End If

            damp_ = 0
            CalAlpha()
            SolvedVarByLLT(f_)
            If Not NormNAN(dvar_) Then
                Exit Do
            End If

            AmulBtoC_g(dvar_, -1.0, dvar_)

            CalDx()

            If SquaredNorm(dvar_) < thres2 Then
                Exit Do
            End If

            updateDxFun_(var1_, dvar_, varMax_, varMin_, varType_, rand_, var2_)

            NormVar(var2_)
            normFun_(var2_, data_, other_)

            predictedError = CalFun(var2_)
            iterValue = currentError - predictedError

            If iterValue > 0 Then
                CopyAtoB_g(var2_, var1_)

                If predictedError < bestError_ Then
                    counter = 0
                    bestError_ = predictedError
                    CopyAtoB_g(var2_, bestVar_)

                    If cloneOther_ Then other_.CopyTo(bestOther_)
                    If predictedError < globalError_ Then
                        globalError_ = predictedError
                    End If
                End If

                thres2 = SquaredNorm(var1_) * efficError_
            End If

            If predictedError < stopError_ Then
                Exit Do
            End If

            ' Relative drop: error 10 to 8 gives 0.2, so thres_ grows by 1.5; a rise of over
            ' 10% or over 100% shrinks thres_ by 0.86 or 0.5.
            iterValue = iterValue / (Math.Abs(currentError) + 0.000000000001)

            If iterValue < -1 Then
                thres_ *= 0.5
                If (thres_ * thres_) < thres2 Then
                    Exit Sub
                End If
            ElseIf iterValue < -0.1 Then
                thres_ *= 0.86
                If (thres_ * thres_) < thres2 Then
                    Exit Sub
                End If
            Else
                If iterValue > 1 Then
                    thres_ += thres_
                ElseIf iterValue > 0.1 Then
                    thres_ *= 1.5
                End If
            End If

            ' The trial point becomes the current point even when it raised the error; only
            ' bestVar_ and bestError_ keep the best point found.
            currentError = predictedError
            CopyAtoB_g(var2_, var1_)

            thres2 = SquaredNorm(var1_) * efficError_

            counter += 1
            ' counter resets on every new best, so the loop ends after eight iterations in a row
            ' without one, or nine if none is ever found.
            If counter > 8 Then
                Exit Do
            End If

        Loop
    End Sub
End Class
''' <summary>
''' A derived optimizer (from ClassNonlinearOptimizer) utilized the Levenbery-Marquardt method to solve Non-Linear equations.
''' </summary>
''' <remarks>
''' <para>It can not solve the problem successfully. Sothat the code to restart from random values should be added.</para>
''' </remarks>
Public Class ClassNonOptimizer_LM : Inherits ClassNonOptimizer_Dense

    Dim g_() As Double = New Double(0) {}

    Public Sub New()
        type_ = ClassNonlinearOptimizer.SolveType_E.LM
    End Sub

    Public Sub Init()
        InitSolver()
        InitLLTSize()

        ReDim g_(varSize_)
    End Sub
    ''' <summary>
    ''' Solve the problem through LM method.
    ''' </summary>
    Public Sub Solve()
        Dim currentError As Double, predictedError As Double, thres As Double, factor As Double, iterValue As Double


        iter_ = 1
        If rand_ Is Nothing Then rand_ = New System.Random(20200426)
        If cloneOther_ Then bestOther_.CopyTo(other_)

        NormVar(bestVar_)
        normFun_(bestVar_, data_, other_)

        bestError_ = CalFun(bestVar_)
        If globalError_ > bestError_ Then
            globalError_ = bestError_
        End If

        If bestError_ <= stopError_ Then
            Exit Sub
        End If

        CopyAtoB_g(bestVar_, var1_)
        damp_ = 0

        CalDiff(var1_, jacobiJ_)
        Calg()

        If MaxNorm(g_) < efficError_ Then
            Exit Sub
        End If

        factor = 2
        thres = SquaredNorm(var1_) * efficError_

        Dim counter As Integer = 0
        Do While Not (iter_ > iterCount_ Or isStop_)
            iter_ += 1

            SolvedVarByLLT(f_)

            If Not NormNAN(dvar_) Then
                Exit Do
            End If

            If SquaredNorm(dvar_) < thres Then
                Exit Do
            End If

            AmulBtoC_g(dvar_, -1.0, dvar_)
            updateDxFun_(var1_, dvar_, varMax_, varMin_, varType_, rand_, var2_)

            NormVar(var2_)
            normFun_(var2_, data_, other_)
            predictedError = CalFun(var2_)
            ' var1_ always equals bestVar_ here, so measuring against bestError_ gives the gain
            ' from the current point.
            iterValue = CalDensity(bestError_, predictedError, dvar_, g_)

            If iterValue > 0 Then
                counter = 0
                bestError_ = predictedError
                CopyAtoB_g(var2_, var1_)
                CopyAtoB_g(var2_, bestVar_)
                If globalError_ > predictedError Then
                    globalError_ = predictedError
                End If

                If cloneOther_ Then other_.CopyTo(bestOther_)
                If predictedError <= stopError_ Then
                    Exit Do
                End If

                ' The Jacobian and g_ are rebuilt only after an accepted step; a rejected step
                ' re-solves at the same point with a larger damp_.
                CalDiff(var1_, jacobiJ_)
                Calg()

                If MaxNorm(g_) < efficError_ Then
                    Exit Do
                End If

                thres = SquaredNorm(var1_) * efficError_
                factor = 2
                ' An accepted step scales damping by 1 - (2*iterValue - 1)^3, floored at 1/3:
                ' iterValue 1 gives 1/3, 0.75 gives 0.875, and 0.5 leaves damp_ unchanged.
                damp_ *= Math.Max(1.0 / 3.0, 1.0 - (Math.Pow(2 * iterValue - 1, 3)))
            Else
                ' damp_ starts at 0, so it is lifted to 0.1 before multiplying; rejections in a
                ' row then give 0.2, 0.8, 6.4 as factor doubles.
                If Math.Abs(damp_) < 0.1 Then
                    damp_ = 0.1
                End If
                damp_ *= factor
                factor += factor
            End If
            counter += 1
            If counter > 8 Then
                Exit Do
            End If

        Loop

    End Sub
    ''' <summary>
    ''' Builds g_ = J^T f; rows of jacobiJ_ are equations and columns are variables 0 to varSize_.
    ''' </summary>
    Private Sub Calg()
        Dim dim1 As Integer
        Dim tempvalue As Double
        dim1 = f_.Length - 1


        For i As Integer = 0 To varSize_
            tempvalue = 0
            For j As Integer = 0 To dim1
                tempvalue = tempvalue + jacobiJ_(j, i) * f_(j)
            Next
            g_(i) = tempvalue
        Next


    End Sub

End Class
