' Fits the parameters of a user-supplied model to the rows of PMath.K1 by minimising the summed
' output of a cost function. The model is reached either through the delegate DllFun or through
' Asm_Fun, which is invoked as a static method. The shared array Asm_Paramter carries the model's
' arguments: slot 0 holds the input data, slot 1 the live parameter array and slot 2 the row
' index. Asm_CostParamters carries the model output and row index to the cost function and to its
' derivative Asm_Cost_DFun. Gradient_nlinFit2_DLL runs a bounded gradient-style descent, while
' LM_Fun2_DLL and LM_Fun2 run a damped normal-equation loop; each updates its parameter array in
' place, copies the best point into a0 or A0, and reports progress on the form's labels, with
' Application.DoEvents letting IsRun stop the run.
Imports System.Reflection

Partial Public Class FormGAnlinfit
    Inherits System.Windows.Forms.Form

#Region "Gradient_nlinFit"
    ''' <summary>
    ''' Returns the lowest total cost reached, and leaves the matching parameters in a0. Er2
    ''' receives the model output per row and Ey the cost per row; da is scratch space for the step
    ''' and R supplies the jitter for bound pulls. MinE only matters when IsCall is true, where it
    ''' decides whether the best-error label is updated.
    ''' </summary>
    Private Function Gradient_nlinFit2_DLL(ByRef Er2() As Double, ByRef a() As Double, ByRef a0() As Double, ByRef da() As Double, ByRef Ey() As Double, ByRef LoopN As Integer, ByRef MinE As Double, ByRef IsCall As Boolean, ByRef R As Random) As Double
        Dim E, Ef, Ey2 As Double

        Dim i, k, m, N1, n As Integer
        Dim Er(0) As Double

        ' n is the last parameter index, so loops over 0 To n touch every parameter.
        n = a.Length - 1

        ' Slot 1 now refers to a itself, so the copy below must go element by element. Assigning a
        ' new array to a would leave the model reading the old one.
        Asm_Paramter(1) = a

        Ef = 0 '原始误差
        ' m is the last row index; each row of K1 is one sample that contributes one cost term.
        m = PMath.M - 1
        For i = 0 To n
            a(i) = a0(i)
        Next

        ' In this mode the model receives the whole K1 table and picks its row from slot 2. In the
        ' other mode it receives a single-row buffer that is refilled before each call.
        If Dll_IsFun2 Then
            Asm_Paramter(0) = PMath.K1
            For N1 = 0 To m
                Asm_Paramter(2) = N1

                E = DllFun.DynamicInvoke(Asm_Paramter)
                ' A NaN or infinite output on the starting point returns 1e200 at once, before any
                ' label is written, with a still equal to a0.
                If Double.IsNaN(E) Or Double.IsInfinity(E) Then
                    Ef = 1.0E+200
                    Return Ef
                Else
                    ' The model output is kept per row so that the cost derivative in the
                    ' iteration can use it without calling the model again.
                    Er2(N1) = E
                    Asm_CostParamters(0) = Er2(N1)
                    Asm_CostParamters(1) = N1
                    E = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
                    Ey(N1) = E
                    Ef += E
                End If
            Next
        Else
            ' k is the last column index of a row: a K1 of 10 rows holding 30 values gives 30 \ 10
            ' - 1 = 2, so columns 0 to 2 are copied.
            k = PMath.K1.Length \ PMath.M - 1
            ReDim Er(k)

            ' Er is the buffer the model reads; the loops below overwrite it with row N1 before
            ' every model or Fun_Diff_Dll call.
            Asm_Paramter(0) = Er

            For N1 = 0 To m
                For i = 0 To k
                    Er(i) = PMath.K1(N1, i)
                Next

                E = DllFun.DynamicInvoke(Asm_Paramter)
                If Double.IsNaN(E) Or Double.IsInfinity(E) Then
                    Ef = 1.0E+200
                    Return Ef
                Else
                    Er2(N1) = E
                    Asm_CostParamters(0) = Er2(N1)
                    Asm_CostParamters(1) = N1
                    E = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
                    Ey(N1) = E
                    Ef += E
                End If
            Next
        End If

        ' If the starting point already beats the target Error_, no iteration runs and no label
        ' changes.
        If Ef < Me.Error_ Then Return Ef
        Me.Label_Error.Text = Ef.ToString
        ' When called from other code, the best-error label changes only if this result beats the
        ' caller's best MinE.
        If IsCall Then
            If MinE > Ef Then Me.Label_MinEr.Text = Ef.ToString
        Else
            Me.Label_MinEr.Text = Ef.ToString
        End If
        '开始迭代

        If Not Me.Dll_IsFun2 Then
            For Z = 1 To LoopN
                If IsRun = False Then
                    Return Ef
                End If

                Application.DoEvents()
                If Not IsCall Then Me.Label_Loop.Text = Z.ToString

                ' da is rebuilt from zero on each pass because it is summed over all rows below.
                For i = 0 To n 'Clear
                    da(i) = 0
                Next
                For N1 = 0 To PMath.M - 1

                    For i = 0 To k
                        Er(i) = PMath.K1(N1, i)
                    Next

                    Asm_CostParamters(0) = Er2(N1)
                    Asm_CostParamters(1) = N1
                    ' Ey(N1) still holds the cost of row N1 at the current a, from the first
                    ' evaluation or from the end of the previous pass. Dividing by the cost
                    ' derivative turns it into cost over slope; for example, a cost of 0.5 and a
                    ' derivative of 0.25 give 2.
                    Ey2 = Asm_Cost_DFun.Invoke(Nothing, Asm_CostParamters)
                    Ey(N1) /= Ey2
                    For i = 0 To n
                        ' Each row adds its ratio divided by what Fun_Diff_Dll returns for
                        ' parameter i at the current a and row.
                        da(i) += Ey(N1) / Fun_Diff_Dll(a, i, Asm_Paramter)
                    Next
                Next

                For i = 0 To n
                    ' The step is the average over all M rows, and the trial value is a(i) minus
                    ' that average.
                    da(i) /= PMath.M
                    Ey2 = (a(i) - da(i))
                    ' A trial value past a bound is replaced by a move of 80 to 100 percent of the
                    ' distance to that bound. For example, with a(i) = 2, a trial value of 7 and
                    ' A_Max = 4, a(i) lands between 3.6 and 4.0.
                    If Ey2 > A_Max(i) Then
                        Ey2 = (A_Max(i) - a(i)) * (0.2 * R.NextDouble + 0.8)
                        a(i) += Ey2
                    ElseIf (Ey2 < A_Min(i)) Then
                        Ey2 = (A_Min(i) - a(i)) * (0.2 * R.NextDouble + 0.8)
                        a(i) += Ey2
                    Else
                        a(i) = Ey2
                    End If
                Next


                ' Ey2 is reused here as the total cost of the new point.
                Ey2 = 0

                For N1 = 0 To PMath.M - 1

                    For i = 0 To k
                        Er(i) = PMath.K1(N1, i)
                    Next

                    E = DllFun.DynamicInvoke(Asm_Paramter)
                    ' A NaN or infinite model value ends the run here, and a0 keeps the best
                    ' point found so far.
                    If Double.IsNaN(E) Or Double.IsInfinity(E) Then
                        Ey2 = 1.0E+200
                        Return Ef
                    Else
                        Er2(N1) = E
                        Asm_CostParamters(0) = Er2(N1)
                        Asm_CostParamters(1) = N1
                        E = Asm_CostFun.Invoke(Nothing, Asm_CostParamters) '误差
                        Ey2 += E
                        Ey(N1) = E
                    End If


                Next

                Me.Label_Error.Text = Ey2.ToString

                ' When the new point is no worse than the old, a caller gets the best result back
                ' at once. A standalone run goes on from the new a, whose Er2 and Ey values feed
                ' the next pass, while Ef and a0 still hold the best point.
                If Ey2 >= Ef Then
                    If Not IsCall Then Continue For
                    Return Ef
                End If

                ' Only an improvement updates Ef and copies a into a0, so a0 always holds the
                ' lowest-cost point seen.
                Ef = Ey2
                If Not IsCall Then
                    Me.Label_MinEr.Text = Ef.ToString
                Else '当被函数调用的时候
                    If Ef < MinE Then
                        Me.Label_MinEr.Text = Ef.ToString
                    End If
                End If
                For i = 0 To n
                    a0(i) = a(i)
                Next

                ' Reaching the target error ends the run early.
                If Ef <= Error_ Then
                    Return Ef
                End If


            Next

            Return Ef
        Else

            ' Same descent as above for the row-index mode: no buffer is filled, and slot 2
            ' selects the row.
            For Z = 1 To LoopN
                If IsRun = False Then
                    Return Ef
                End If

                Application.DoEvents()
                If Not IsCall Then Me.Label_Loop.Text = Z.ToString

                For i = 0 To n 'Clear
                    da(i) = 0
                Next
                For N1 = 0 To PMath.M - 1
                    ' Slot 2 must be set before Fun_Diff_Dll because that call receives
                    ' Asm_Paramter and so evaluates row N1.
                    Asm_Paramter(2) = N1
                    Asm_CostParamters(0) = Er2(N1)
                    Asm_CostParamters(1) = N1

                    Ey2 = Asm_Cost_DFun.Invoke(Nothing, Asm_CostParamters)

                    Ey(N1) /= Ey2
                    For i = 0 To n
                        da(i) += Ey(N1) / Fun_Diff_Dll(a, i, Asm_Paramter)
                    Next
                Next

                For i = 0 To n
                    da(i) /= PMath.M
                    Ey2 = (a(i) - da(i))
                    If Ey2 > A_Max(i) Then
                        Ey2 = (A_Max(i) - a(i)) * (0.2 * R.NextDouble + 0.8)
                        a(i) += Ey2
                    ElseIf (Ey2 < A_Min(i)) Then
                        Ey2 = (A_Min(i) - a(i)) * (0.2 * R.NextDouble + 0.8)
                        a(i) += Ey2
                    Else
                        a(i) = Ey2
                    End If
                Next


                Ey2 = 0
                For N1 = 0 To PMath.M - 1
                    ' Each row is re-evaluated at the updated a by pointing slot 2 at it.
                    Asm_Paramter(2) = N1
                    E = DllFun.DynamicInvoke(Asm_Paramter)
                    If Double.IsNaN(E) Or Double.IsInfinity(E) Then
                        Ey2 = 1.0E+200
                        Return Ef
                    Else
                        Er2(N1) = E
                        Asm_CostParamters(0) = Er2(N1)
                        Asm_CostParamters(1) = N1
                        E = Asm_CostFun.Invoke(Nothing, Asm_CostParamters) '误差
                        Ey2 += E
                        Ey(N1) = E
                    End If
                Next

                Me.Label_Error.Text = Ey2.ToString

                ' Same accept-or-continue rule as in the row-buffer branch.
                If Ey2 >= Ef Then
                    If Not IsCall Then Continue For
                    Return Ef
                End If


                Ef = Ey2
                If Not IsCall Then
                    Me.Label_MinEr.Text = Ef.ToString
                Else '当被函数调用的时候
                    If Ef < MinE Then
                        Me.Label_MinEr.Text = Ef.ToString
                    End If
                End If
                For i = 0 To n
                    a0(i) = a(i)
                Next

                If Ef <= Error_ Then
                    Return Ef
                End If


            Next

            Return Ef


        End If
    End Function
#End Region

#Region "LM_Fun2"
    ''' <summary>
    ''' Damped least-squares loop over the DllFun model. A holds, per row and parameter, the
    ''' Fun_Diff_Dll value times the cost derivative, and W holds the negated costs. G = AᵀA and Z =
    ''' AᵀW form the system (G + damping)·X = Z, whose solution X becomes the step on A1. A0
    ''' receives the best A1 seen, and the loop stops on LoopSum, the Error_ target, IsRun, a tiny
    ''' step or a failed damping search.
    ''' </summary>
    Private Sub LM_Fun2_DLL()
        Dim G(,) As Double = New Double(0, 0) {}
        Dim A(,) As Double = New Double(0, 0) {}
        Dim W() As Double = New Double(0) {}
        Dim V(,) As Double = New Double(0, 0) {}
        Dim Z() As Double = New Double(0) {}
        Dim X() As Double = New Double(0) {}
        Dim A1() As Double = New Double(0) {}
        Dim Ug() As Double = New Double(0) {}

        Dim Rnd As New Random(System.Environment.TickCount)
        Dim n As Integer = PMath.K1.Length \ PMath.M - 1, j, k As Integer
        Dim m2 As Integer = A0.Length - 1
        Dim I As Integer
        Dim F2, Er2, QuadraticE, Ul, Tmp, Lambda As Double
        Dim u, p, u2 As Integer
        Dim Ag() As Integer = New Integer(0) {}

        ' A has one row per sample and one column per parameter, G is the square normal matrix and
        ' W holds one residual per sample.
        ReDim A(PMath.M - 1, m2)
        ReDim G(m2, m2)
        ReDim Z(m2)
        ReDim X(m2)
        ReDim W(PMath.M - 1)
        ReDim A1(m2)
        ' Ag is only handed to MathSove_nlinFit; V holds the lower-triangular factor for the
        ' built-in decomposition.
        If Me.IsMathSolve = 1 Then
            ReDim Ag(m2)
        Else
            ReDim V(m2, m2)
        End If

        ' With F2 at 1e200, the first evaluated point is always recorded as the best.
        F2 = 1.0E+200

        ' A1 is the trial point; binding it to slot 1 means every in-place change is seen by the
        ' model and Fun_Diff_Dll.
        Asm_Paramter(1) = A1
        u2 = PMath.M - 1

        For j = 0 To m2
            A1(j) = A0(j)
        Next
        If Not Me.Dll_IsFun2 Then
            n = PMath.K1.Length \ PMath.M - 1
            ReDim Ug(n)
            Asm_Paramter(0) = Ug
        Else
            Asm_Paramter(0) = PMath.K1
        End If

        ' k counts passes since A and G were last rebuilt. Only k = 1 recomputes them, so with
        ' MMax = 3 rebuilds happen on passes 0, 3, 6 and so on, and passes in between reuse the
        ' old matrix with a fresh residual.
        k = 1

        For l = 0 To LoopSum
            Me.Label_Loop.Text = l.ToString
            Application.DoEvents()
            Er2 = 0
            If k = 1 Then


                If Dll_IsFun2 Then
                    For u = 0 To u2
                        Asm_Paramter(2) = u
                        Ul = DllFun.DynamicInvoke(Asm_Paramter)

                        Asm_CostParamters(0) = Ul
                        Asm_CostParamters(1) = u
                        QuadraticE = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
                        Er2 += QuadraticE
                        ' The residual is the negated cost, so solving for X moves the parameters
                        ' in the direction that reduces the cost.
                        W(u) = 0 - QuadraticE

                        QuadraticE = Asm_Cost_DFun.Invoke(Nothing, Asm_CostParamters)
                        For p = 0 To m2
                            ' Each entry multiplies the Fun_Diff_Dll value for parameter p by the
                            ' cost derivative for this row's output.
                            A(u, p) = Fun_Diff_Dll(A1, p, Asm_Paramter) * QuadraticE
                        Next
                    Next
                Else
                    For u = 0 To u2
                        For j = 0 To n
                            Ug(j) = PMath.K1(u, j)
                        Next

                        Ul = DllFun.DynamicInvoke(Asm_Paramter)

                        Asm_CostParamters(0) = Ul
                        Asm_CostParamters(1) = u
                        QuadraticE = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
                        Er2 += QuadraticE
                        W(u) = 0 - QuadraticE

                        QuadraticE = Asm_Cost_DFun.Invoke(Nothing, Asm_CostParamters)
                        For p = 0 To m2
                            A(u, p) = Fun_Diff_Dll(A1, p, Asm_Paramter) * QuadraticE
                        Next
                    Next
                End If
            Else
                If Dll_IsFun2 Then
                    For u = 0 To u2
                        Asm_Paramter(2) = u
                        Ul = DllFun.DynamicInvoke(Asm_Paramter)

                        Asm_CostParamters(0) = Ul
                        Asm_CostParamters(1) = u
                        QuadraticE = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
                        Er2 += QuadraticE
                        W(u) = 0 - QuadraticE
                    Next
                Else
                    For u = 0 To u2
                        For j = 0 To n
                            Ug(j) = PMath.K1(u, j)
                        Next

                        Ul = DllFun.DynamicInvoke(Asm_Paramter)

                        Asm_CostParamters(0) = Ul
                        Asm_CostParamters(1) = u
                        QuadraticE = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
                        Er2 += QuadraticE
                        W(u) = 0 - QuadraticE
                    Next
                End If
            End If

            ' Any point with cost no worse than the best so far becomes A0, ties included; the
            ' step below is taken either way.
            If (Er2 <= F2) Then
                For u = 0 To m2
                    A0(u) = A1(u)
                Next
                F2 = Er2
                Me.Label_MinEr.Text = (F2).ToString
                If (Er2 <= Error_) Then Exit For
            End If

            Me.Label_Error.Text = (Er2).ToString

            If Not Me.IsRun Then Exit For

            ' Only the upper triangle is computed and mirrored into G(j, I) because AᵀA is
            ' symmetric.
            If k = 1 Then
                For I = 0 To m2
                    For j = I To m2
                        Er2 = 0
                        For u = 0 To u2
                            Er2 += A(u, I) * A(u, j)
                        Next
                        G(j, I) = Er2
                        G(I, j) = Er2
                    Next
                    Er2 = 0
                    For u = 0 To u2
                        Er2 += A(u, I) * W(u)
                    Next
                    Z(I) = Er2
                Next
            Else
                ' On reuse passes G keeps its old contents, so only Z is refreshed from the new
                ' residuals.
                For I = 0 To m2
                    Er2 = 0
                    For u = 0 To u2
                        Er2 += A(u, I) * W(u)
                    Next
                    Z(I) = Er2
                Next
            End If

            Lambda = 0
            Do
                For I = 0 To m2

                    ' Lambda is added on top of what earlier passes of this Do loop added. After
                    ' retries with 0.01 and 0.08, for example, the diagonal carries 0.09 more than
                    ' AᵀA.
                    G(I, I) += Lambda
                Next

                If Me.IsMathSolve = 1 Then

                    If My.Forms.FormNumber.Run_Function.MathSove_nlinFit(G, Z, m2, X, Ag) Then
                        Exit Do
                    End If
                    ' This path retries with 0.1, 0.8, 6.4 and so on until the solver reports
                    ' success; past 1e6 the whole fit ends at s1 with no step applied.
                    If Lambda = 0 Then
                        Lambda = 0.1
                    Else
                        If Lambda > 1000000 Then GoTo s1
                        Lambda *= 8
                    End If
                    Continue Do

                ElseIf Me.IsMathSolve = 2 Then
                    ' This solver's result is taken as is: control falls to the Exit Do below with
                    ' no retry.
                    My.Forms.FormNumber.Run_Function.SolveByLLT(G, Z, X)
                Else
                    ' Cholesky factorisation G = V·Vᵀ. A pivot of zero or less means G is not
                    ' positive definite at this damping, so control jumps to s2 to raise Lambda.
                    If G(0, 0) <= 0 Then GoTo s2
                    V(0, 0) = Math.Sqrt(G(0, 0))
                    For I = 1 To m2
                        Tmp = G(I, I)
                        For j = 0 To I - 1
                            Er2 = G(I, j)

                            For p = 0 To j - 1
                                Er2 -= V(I, p) * V(j, p)
                            Next
                            Er2 /= V(j, j)
                            Tmp -= (Er2 ^ 2)

                            V(I, j) = Er2
                        Next
                        If Tmp <= 0 Then GoTo s2
                        V(I, I) = Math.Sqrt(Tmp)
                    Next

                    ' Forward substitution solves V·y = Z, storing y in X.
                    For I = 0 To m2
                        Er2 = Z(I)
                        For j = 0 To I - 1
                            Er2 -= V(I, j) * X(j)
                        Next
                        X(I) = Er2 / V(I, I)
                    Next

                    ' Back substitution solves Vᵀ·x = y, writing x into Z from the last index
                    ' down. Z is rebuilt on the next pass, so overwriting it here is harmless; X
                    ' then receives the result.
                    For I = m2 To 0 Step -1
                        Er2 = X(I)
                        For j = I + 1 To m2
                            Er2 -= V(j, I) * Z(j)
                        Next
                        Z(I) = Er2 / V(I, I)
                    Next
                    For I = 0 To m2
                        X(I) = Z(I)
                    Next

                    Exit Do
s2:
                    ' This path starts at 0.01 and then grows by 8 each retry. Past 1e6 it jumps
                    ' to s1, ending the fit with A0 holding the best point so far.
                    If Lambda = 0 Then
                        Lambda = 0.01
                    Else
                        If Lambda > 1000000 Then GoTo s1
                        Lambda *= 8
                    End If
                    Continue Do
                End If

                Exit Do
            Loop

            Ul = 0
            Er2 = 0
            ' Er2 now sums the absolute step sizes. Each parameter moves by X, and past a bound it
            ' moves 80 to 100 percent of the way to that bound instead.
            For I = 0 To m2
                Er2 += Math.Abs(X(I))
                Tmp = A1(I) + X(I)
                If Tmp > A_Max(I) Then
                    Tmp = A1(I) + (A_Max(I) - A1(I)) * (0.8 + 0.2 * Rnd.NextDouble)
                ElseIf Tmp < A_Min(I) Then
                    Tmp = A1(I) + (A_Min(I) - A1(I)) * (0.8 + 0.2 * Rnd.NextDouble)
                End If
                A1(I) = Tmp
            Next
            ' A total step below 1e-12 means the parameters have stopped changing, so the loop
            ' ends.
            If Er2 < 0.000000000001 Then Exit For

            ' k wraps back to 1 after MMax, which forces a rebuild of A and G on the next pass.
            If k >= MMax Then
                k = 1
            Else
                k += 1
            End If

        Next
s1:
    End Sub


    ''' <summary>
    ''' Same damped loop as LM_Fun2_DLL, except that the model is Asm_Fun, the slopes come from
    ''' Fun_Diff, and each row is chosen through slot 2. Slot 0 is used with whatever it already
    ''' holds.
    ''' </summary>
    Private Sub LM_Fun2()
        Dim G(,) As Double = New Double(0, 0) {}
        Dim A(,) As Double = New Double(0, 0) {}
        Dim W() As Double = New Double(0) {}
        Dim V(,) As Double = New Double(0, 0) {}
        Dim Z() As Double = New Double(0) {}
        Dim X() As Double = New Double(0) {}
        Dim A1() As Double = New Double(0) {}

        Dim Rnd As New Random(System.Environment.TickCount)
        Dim n As Integer = PMath.K1.Length \ PMath.M - 1, j, k As Integer
        Dim m2 As Integer = A0.Length - 1
        Dim I As Integer
        Dim F2, Er2, QuadraticE, Ul, Tmp, Lambda As Double
        Dim u, p, u2 As Integer
        Dim Ag() As Integer = New Integer(0) {}

        ReDim A(PMath.M - 1, m2)
        ReDim G(m2, m2)
        ReDim Z(m2)
        ReDim X(m2)
        ReDim W(PMath.M - 1)
        ReDim A1(m2)
        If Me.IsMathSolve = 1 Then
            ReDim Ag(m2)
        Else
            ReDim V(m2, m2)
        End If

        F2 = 1.0E+200

        Asm_Paramter(1) = A1
        u2 = PMath.M - 1

        For j = 0 To m2
            A1(j) = A0(j)
        Next

        k = 1

        For l = 0 To LoopSum
            Me.Label_Loop.Text = l.ToString
            Application.DoEvents()
            Er2 = 0
            If k = 1 Then
                For u = 0 To u2
                    Asm_Paramter(2) = u
                    ' The Object returned by Invoke is converted to Double on assignment.
                    Ul = Asm_Fun.Invoke(Nothing, Asm_Paramter)

                    Asm_CostParamters(0) = Ul
                    Asm_CostParamters(1) = u
                    QuadraticE = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
                    Er2 += QuadraticE
                    W(u) = -QuadraticE

                    QuadraticE = Asm_Cost_DFun.Invoke(Nothing, Asm_CostParamters)
                    For p = 0 To m2
                        A(u, p) = Fun_Diff(A1, p, Asm_Paramter) * QuadraticE
                    Next
                Next
            Else
                For u = 0 To u2
                    Asm_Paramter(2) = u
                    Ul = Asm_Fun.Invoke(Nothing, Asm_Paramter)

                    Asm_CostParamters(0) = Ul
                    Asm_CostParamters(1) = u
                    QuadraticE = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
                    Er2 += QuadraticE
                    W(u) = -QuadraticE
                Next
            End If

            ' Best-point bookkeeping works as in the DLL version: ties also replace A0.
            If (Er2 <= F2) Then
                For u = 0 To m2
                    A0(u) = A1(u)
                Next
                F2 = Er2
                Me.Label_MinEr.Text = (F2).ToString
                If (Er2 <= Error_) Then Exit For
            End If

            Me.Label_Error.Text = (Er2).ToString

            If Not Me.IsRun Then Exit For

            ' A and G are rebuilt only when k = 1; otherwise only Z is refreshed against the
            ' reused matrix.
            If k = 1 Then
                For I = 0 To m2
                    For j = I To m2
                        Er2 = 0
                        For u = 0 To u2
                            Er2 += A(u, I) * A(u, j)
                        Next
                        G(j, I) = Er2
                        G(I, j) = Er2
                    Next
                    Er2 = 0
                    For u = 0 To u2
                        Er2 += A(u, I) * W(u)
                    Next
                    Z(I) = Er2
                Next
            Else
                For I = 0 To m2
                    Er2 = 0
                    For u = 0 To u2
                        Er2 += A(u, I) * W(u)
                    Next
                    Z(I) = Er2
                Next
            End If

            Lambda = 0
            Do
                For I = 0 To m2

                    ' Damping accumulates on the diagonal over retries, as in the DLL version.
                    G(I, I) += Lambda
                Next

                If Me.IsMathSolve = 1 Then

                    If My.Forms.FormNumber.Run_Function.MathSove_nlinFit(G, Z, m2, X, Ag) Then
                        Exit Do
                    End If
                    If Lambda = 0 Then
                        Lambda = 0.1
                    Else
                        If Lambda > 1000000 Then GoTo s1
                        Lambda *= 8
                    End If
                    Continue Do

                ElseIf Me.IsMathSolve = 2 Then
                    My.Forms.FormNumber.Run_Function.SolveByLLT(G, Z, X)
                Else
                    ' Cholesky path: a non-positive pivot sends control to s2 for more damping.
                    If G(0, 0) <= 0 Then GoTo s2
                    V(0, 0) = Math.Sqrt(G(0, 0))
                    For I = 1 To m2
                        Tmp = G(I, I)
                        For j = 0 To I - 1
                            Er2 = G(I, j)

                            For p = 0 To j - 1
                                Er2 -= V(I, p) * V(j, p)
                            Next
                            Er2 /= V(j, j)
                            Tmp -= (Er2 ^ 2)

                            V(I, j) = Er2
                        Next
                        If Tmp <= 0 Then GoTo s2
                        V(I, I) = Math.Sqrt(Tmp)
                    Next

                    For I = 0 To m2
                        Er2 = Z(I)
                        For j = 0 To I - 1
                            Er2 -= V(I, j) * X(j)
                        Next
                        X(I) = Er2 / V(I, I)
                    Next

                    For I = m2 To 0 Step -1
                        Er2 = X(I)
                        For j = I + 1 To m2
                            Er2 -= V(j, I) * Z(j)
                        Next
                        Z(I) = Er2 / V(I, I)
                    Next
                    For I = 0 To m2
                        X(I) = Z(I)
                    Next

                    Exit Do
s2:
                    ' Retries start at 0.01 and multiply by 8 until Lambda passes 1e6, which ends
                    ' the whole fit at s1.
                    If Lambda = 0 Then
                        Lambda = 0.01
                    Else
                        If Lambda > 1000000 Then GoTo s1
                        Lambda *= 8
                    End If
                    Continue Do
                End If

                Exit Do
            Loop

            Ul = 0
            Er2 = 0
            ' The step is applied with the same bound pull, and Er2 collects its absolute size for
            ' the convergence test.
            For I = 0 To m2
                Er2 += Math.Abs(X(I))
                Tmp = A1(I) + X(I)
                If Tmp > A_Max(I) Then
                    Tmp = A1(I) + (A_Max(I) - A1(I)) * (0.8 + 0.2 * Rnd.NextDouble)
                ElseIf Tmp < A_Min(I) Then
                    Tmp = A1(I) + (A_Min(I) - A1(I)) * (0.8 + 0.2 * Rnd.NextDouble)
                End If
                A1(I) = Tmp
            Next
            If Er2 < 0.000000000001 Then Exit For

            ' k cycles from 1 to MMax, so the matrix is rebuilt every MMax passes.
            If k >= MMax Then
                k = 1
            Else
                k += 1
            End If

        Next
s1:
    End Sub
#End Region
End Class
