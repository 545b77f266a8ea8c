''' <summary>
''' Forms the normal equations of a dense least-squares step and hands them, with the damping value
''' damp_, to ModuleFun.SolveLLT, which writes the step into dvar_. InitLLTSize must run after
''' varSize_ and f_ are set and before SolvedVarByLLT, because it sizes the square matrices to
''' varSize_ + 1 and gives the Jacobian one row per residual. CalDensity compares an actual error
''' drop with the drop the damped model predicts.
''' </summary>
Public Class ClassNonOptimizer_Dense
    Inherits ClassNonlinearOptimizer
    Protected jacobiJ_(,) As Double = New Double(0, 0) {}

    Protected sA_(,) As Double = New Double(0, 0) {}
    Protected sL_(,) As Double = New Double(0, 0) {}
    Protected sb_() As Double = New Double(0) {}
    Protected damp_ As Double
    Protected Sub InitLLTSize()
        ReDim sA_(varSize_, varSize_)
        ReDim sL_(varSize_, varSize_)
        ReDim sb_(varSize_)
        ReDim jacobiJ_(f_.Length - 1, varSize_)
    End Sub

    ''' <summary>
    ''' Only the j &gt;= i half is looped, but each entry is mirrored, so sA_ is the full symmetric
    ''' Jᵀ·J; sb_ is Jᵀ·fer, with one fer entry per Jacobian row.
    ''' </summary>
    Protected Sub SolvedVarByLLT(ByRef fer() As Double)
        Dim sum As Double
        Dim lastRow As Integer = fer.Length - 1
        Dim i As Integer = 0
        While i <= varSize_
            Dim j As Integer = i
            While j <= varSize_
                sum = 0
                Dim k As Integer = 0
                While k <= lastRow
                    sum += jacobiJ_(k, i) * jacobiJ_(k, j)
                    k += 1
                End While
                sA_(i, j) = sum
                sA_(j, i) = sum
                j += 1
            End While
            i += 1
        End While
        Dim l As Integer = 0
        While l <= varSize_
            sum = 0
            Dim k As Integer = 0
            While k <= lastRow
                sum += jacobiJ_(k, l) * fer(k)
                k += 1
            End While
            sb_(l) = sum
            l += 1
        End While
        ModuleFun.SolveLLT(sA_, sL_, sb_, damp_, dvar_)
    End Sub


    Protected Function CalDensity(ByRef f0 As Double, ByRef f1 As Double, ByRef hlm() As Double, ByRef g() As Double) As Object
        Dim denom As Double = 0.0
        Dim i As Integer = 0
        While i <= varSize_
            denom += hlm(i) * (hlm(i) * damp_ - g(i))
            i += 1
        End While
        ' Any denominator within 1e-16 of zero, of either sign, becomes +1e-16, so the ratio keeps
        ' the sign of f0 − f1 instead of dividing by zero.
        If Math.Abs(denom) < 0.0000000000000001 Then
            denom = 0.0000000000000001
        End If
        Return (f0 - f1) / denom
    End Function

End Class
