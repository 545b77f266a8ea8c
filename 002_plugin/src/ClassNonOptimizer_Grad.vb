''' <summary>
''' Runs an undamped Gauss–Newton descent with a backtracking line search, built on the dense
''' normal-equation solver. Init must run before Solve so that the base solver and the matrices are
''' sized. Each iteration rebuilds the Jacobian at var1_, solves for a step and probes it through
''' hl, which leaves the probed point in var2_. Improvements are copied into bestVar_, and also into
''' bestOther_ when cloneOther_ is set.
''' </summary>
Public Class ClassNonOptimizer_Grad
    Inherits ClassNonOptimizer_Dense

    Public Sub New()
        type_ = SolveType_E.Grad
    End Sub

    Public Sub Init()
        InitSolver()
        InitLLTSize()
    End Sub

    Public Sub Solve()
        Dim lineFun As Func(Of Double, Double) = AddressOf hl
        Dim stepSize As Double
        Dim trialError As Double
        ' Restores the auxiliary object saved with the best point, so the first evaluation starts
        ' from that state.
        If cloneOther_ = True Then
            bestOther_.CopyTo(other_)
        End If
        iter_ = 1
        NormVar(bestVar_)
        normFun_(bestVar_, data_, other_)
        bestError_ = CalFun(bestVar_)
        If globalError_ > bestError_ Then
            globalError_ = bestError_
        End If
        If bestError_ <= stopError_ Then
            globalError_ = bestError_
        Else
            If rand_ Is Nothing Then
                ' A fixed seed makes repeated runs draw the same numbers when no generator was
                ' supplied.
                rand_ = New Random(20200426)
            End If
            CopyAtoB_g(bestVar_, var1_)
            trialError = 0.0
            Dim noGainCount As Integer = 0
            While iter_ <= iterCount_ And Not isStop_
                iter_ += 1
                CalDiff(var1_, jacobiJ_)
                ' Zero damping makes the step the plain solution of Jᵀ·J·d = Jᵀ·f.
                damp_ = 0.0
                SolvedVarByLLT(f_)
                If MaxNorm(dvar_) < efficError_ Then
                    Exit While
                End If
                ' Negating the solved d turns it into a step that reduces the residuals.
                AmulBtoC_g(dvar_, -1.0, dvar_)
                trialError = lineFun(1.0)
                Dim isGood As Boolean = trialError < bestError_
                If Not isGood Then
                    ' Backtracking tries 2.56, 1.28, … down to 2.56/2^11 = 0.00125, twelve trials
                    ' in all. var2_ holds the last probed point, and that point is what gets
                    ' copied on success.
                    stepSize = 2.56
                    Dim j As Integer = 1
                    Do
                        trialError = lineFun(stepSize)
                        If trialError < bestError_ Then
                            isGood = True
                            Exit Do
                        End If
                        ' A stop request ends the whole descent, not just the line search.
                        If isStop_ Then
                            Exit While
                        End If
                        stepSize /= 2.0
                        j += 1
                    Loop While j <= 12
                End If
                If isGood Then
                    noGainCount = 0
                    bestError_ = trialError
                    CopyAtoB_g(var2_, bestVar_)
                    If cloneOther_ = True Then
                        other_.CopyTo(bestOther_)
                    End If
                    If globalError_ > trialError Then
                        globalError_ = trialError
                    End If
                    If bestError_ <= stopError_ Then
                        Exit While
                    End If
                    CopyAtoB_g(var2_, var1_)
                Else
                    lineFun(1.0)
                    CopyAtoB_g(var2_, var1_)
                End If
                ' A good step resets the counter before this increment, so the loop ends after
                ' eight failing iterations that follow a good one, or after nine if none has
                ' succeeded.
                noGainCount += 1
                If noGainCount > 8 Then
                    Exit While
                End If
            End While
        End If
    End Sub

    ''' <summary>
    ''' Evaluates the error at the point updateDxFun_ builds from var1_ and z·dvar_ within the
    ''' bounds and types. It writes that point to var2_ and refreshes other_ through normFun_ before
    ''' CalFun.
    ''' </summary>
    Private Function hl(z As Double) As Double
        AmulBtoC_g(dvar_, z, dvar2_)
        updateDxFun_(var1_, dvar2_, varMax_, varMin_, varType_, rand_, var2_)
        NormVar(var2_)
        normFun_.Invoke(var2_, data_, other_)
        Return CalFun(var2_)
    End Function


End Class
