' Minimizes a summed cost over sample or equation residuals by stepping a parameter vector inside
' bounds, with the residuals, the cost and the cost derivative supplied by invoked methods or
' delegates. Fun and Fun_Dll_Run evaluate the total cost once for one parameter set. The four
' Gradient_ functions repeat a step-evaluate-accept loop and report progress in the form's labels.
' All of them pass arguments through shared object arrays (Asm_Paramter, Asm_Equation,
' Asm_DiffParamters, Asm_CostParamters) whose slots are overwritten before each invocation, so the
' slot layout must match the invoked code and the functions must not run interleaved. In each
' Gradient_ function a0 holds the best point found, a holds the latest trial, and the return value
' is the best total cost.
Partial Public Class FormGAnlinfit
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Sums the cost of each of the PMath.m sample residuals for parameters a; slot 1 of
    ''' Asm_Paramter carries a, slot 2 carries the sample index, and each residual goes to
    ''' Asm_CostFun with that index. A NaN total is replaced by 1.0E+200 so that a caller comparing
    ''' costs sees a very bad point instead of NaN, against which every comparison is false.
    ''' </summary>
    Private Function Fun(ByRef a() As Double) As Double
        Dim Ei As Double, E As Double
        E = 0
        Asm_Paramter(1) = a
        For i = 0 To PMath.m - 1
            '------------------------------------------
            Asm_Paramter(2) = i
            '------------------------------------------
            Ei = Asm_Fun.Invoke(Nothing, Asm_Paramter)
            Asm_CostParamters(0) = Ei
            Asm_CostParamters(1) = i
            E += Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
            '-----------------------------------------------
        Next
        If Double.IsNaN(E) Then
            Fun = 1.0E+200
        Else
            Fun = E
        End If
    End Function



    ''' <summary>
    ''' Computes the same total cost as Fun, but the residuals come from the DllFun delegate, with
    ''' the data in slot 0 of Asm_Paramter.
    ''' </summary>
    Private Function Fun_Dll_Run(ByRef a() As Double) As Double
        Dim Ei As Double, E As Double, X(0) As Double
        E = 0
        Asm_Paramter(1) = a
        ' With Dll_IsFun2 the delegate gets the whole PMath.K1 table plus the row index in slot 2;
        ' otherwise it gets only one row copied into X and never sees the index.
        If Dll_IsFun2 Then
            Asm_Paramter(0) = PMath.K1
            For i = 0 To PMath.m - 1
                '------------------------------------------
                Asm_Paramter(2) = i
                '------------------------------------------
                Ei = DllFun.DynamicInvoke(Asm_Paramter)
                Asm_CostParamters(0) = Ei
                Asm_CostParamters(1) = i
                E += Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
                '-----------------------------------------------
            Next
        Else
            Dim j As Integer, ndim As Integer
            ' Gives the column count minus one, taking K1 as an m-row table: for a 10 by 3 K1,
            ' Length 30 \ 10 - 1 = 2, so X is ReDim'd to indexes 0..2.
            ndim = PMath.K1.Length \ PMath.m - 1
            ReDim X(ndim)
            ' X is stored after the ReDim, and the loop below refills this same array in place, so
            ' the delegate sees each new row without slot 0 being reassigned.
            Asm_Paramter(0) = X
            For i = 0 To PMath.m - 1
                '------------------------------------------
                For j = 0 To ndim
                    X(j) = PMath.K1(i, j)
                Next
                '------------------------------------------
                Ei = DllFun.DynamicInvoke(Asm_Paramter)
                Asm_CostParamters(0) = Ei
                Asm_CostParamters(1) = i
                E += Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
                '-----------------------------------------------
            Next
        End If
        If Double.IsNaN(E) Then
            Fun_Dll_Run = 1.0E+200
        Else
            Fun_Dll_Run = E
        End If
    End Function


    ''' <summary>
    ''' Step search for a system of JackM + 1 equations: Asm_Fun with Asm_Equation (slot 0 the
    ''' parameters, slot 1 the equation index) gives residual s, and Asm_CostFun turns it into the
    ''' cost term Ey(s). Er2 and Ey need at least JackM + 1 entries, and da, a0, A_Min and A_Max
    ''' need at least as many as a. LoopN caps the iterations, and IsCall marks a call within a
    ''' larger run in which MinE is the best cost found elsewhere.
    ''' </summary>
    Private Function Gradient_Equal(ByRef Er2() As Double, ByRef a() As Double, ByRef a0() As Double, ByRef da() As Double, ByRef Ey() As Double, ByRef LoopN As Integer, ByRef MinE As Double, ByRef IsCall As Boolean, ByRef R As Random) As Double
        Dim er_next As Double
        Dim er_pre As Double

        Dim da0 As Double
        Dim i As Integer, U As Integer, s As Integer

        Dim S1 As Double, Ey_i As Double, S_Err As Double
        U = a.Length - 1
        ' Asm_Equation keeps a reference to a, so Asm_Fun sees the in-place writes to a below; a
        ' must not be replaced by a new array.
        Asm_Equation(0) = a

        S1 = 0
        ' Starts from the stored best point a0, so the first S1 belongs to a0.
        For i = 0 To U
            a(i) = a0(i)
        Next
        For s = 0 To JackM
            Asm_Equation(1) = s
            er_next = Asm_Fun.Invoke(Nothing, Asm_Equation)
            Er2(s) = er_next
            Asm_CostParamters(0) = Er2(s)
            Asm_CostParamters(1) = s
            Ey_i = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
            Ey(s) = Ey_i
                S1 += Ey_i
        Next

        ' This test is strict, while the loop below stops on S1 <= Error_.
        If S1 < Error_ Then
            Gradient_Equal = S1
            Exit Function
        End If

        Label_Error.Text = S1.ToString
        ' Under IsCall the best-cost label changes only when this run beats the outside best MinE.
        If IsCall Then
            If MinE > S1 Then
                Label_MinEr.Text = S1.ToString
            End If
        Else
            Label_MinEr.Text = S1.ToString
        End If

        Dim ts As Integer = LoopN
        Dim n As Integer

        ' Each iteration builds a step from the current Er2 and Ey, clamps it to the bounds,
        ' re-evaluates, and copies the point into a0 only if the total cost fell.
        For n = 1 To ts
            If IsRun = False Then
                Gradient_Equal = S1
                Exit Function
            End If

            ' Lets the form process pending events between iterations, so the labels repaint and
            ' IsRun can change before the next check.
            Application.DoEvents()
            If IsCall = False Then
                Label_Loop.Text = n.ToString
            End If
            For i = 0 To U
                da(i) = 0
            Next
            ' Each term is the cost divided by the derivative from Asm_Cost_DFun, then divided by
            ' Fun_Diff's value for parameter i. With cost 4, derivative 4 and Fun_Diff 0.5, the
            ' term adds 4 / 4 / 0.5 = 2 to da(i). A zero derivative or a zero Fun_Diff value makes
            ' the term infinite. Ey is read here, not changed.
            For s = 0 To JackM
                Asm_Equation(1) = s
                Asm_CostParamters(0) = Er2(s)
                Asm_CostParamters(1) = s
                er_pre = Asm_Cost_DFun.Invoke(Nothing, Asm_CostParamters)
                Ey_i = Ey(s) / er_pre
                For i = 0 To U
                    da(i) += Ey_i / Fun_Diff(a, i, Asm_Equation)
                Next
            Next
                ' The summed step is averaged over the JackM + 1 equations before it is subtracted
                ' from a(i).
                For i = 0 To U
                da(i) /= JackM + 1
                    da0 = a(i) - da(i)
                    ' A step past a bound is replaced by 80 to 100 percent of the distance to that
                    ' bound, since NextDouble lies in [0, 1). With a(i) = 1, A_Max(i) = 2 and
                    ' da(i) = -5, the proposal 6 is too large, so a(i) ends in [1.8, 2.0) and
                    ' stays inside the bound if it started inside.
                    If da0 > A_Max(i) Then
                        da0 = (A_Max(i) - a(i)) * (0.2 * R.NextDouble() + 0.8)
                        a(i) += da0
                    ElseIf da0 < A_Min(i) Then
                        da0 = (A_Min(i) - a(i)) * (0.2 * R.NextDouble() + 0.8)
                        a(i) += da0
                    Else
                        a(i) = da0
                    End If
                Next
            ' Re-evaluates every residual at the trial point; Er2 and Ey now belong to this point
            ' and feed the next step even if the point is rejected.
            S_Err = 0

            For s = 0 To JackM
                Asm_Equation(1) = s
                er_next = Asm_Fun.Invoke(Nothing, Asm_Equation)
                Er2(s) = er_next
                Asm_CostParamters(0) = Er2(s)
                Asm_CostParamters(1) = s
                Ey_i = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
                Ey(s) = Ey_i
                    S_Err += Ey_i
            Next

            Label_Error.Text = S_Err.ToString
            ' A worse trial ends an IsCall run with the previous best. Otherwise the loop keeps
            ' stepping from the worse point in a, while a0 and S1 still hold the best.
            If (S_Err >= S1) Then
                If IsCall Then
                    Gradient_Equal = S1
                    Exit Function
                End If
            Else
                S1 = S_Err
                If IsCall = False Then
                    Label_MinEr.Text = S1.ToString
                Else
                    If (S1 < MinE) Then
                        Label_MinEr.Text = S1.ToString
                    End If
                End If
                ' Only improvements are copied into a0, so a0 stays matched to S1 and to the value
                ' returned.
                For i = 0 To U
                    a0(i) = a(i)
                Next
                If S1 <= Error_ Then
                    Gradient_Equal = S1
                    Exit Function
                End If
            End If
        Next
        Gradient_Equal = S1
    End Function


    ''' <summary>
    ''' Runs the same search as Gradient_Equal, with residuals from DllFun, whose arguments hold the
    ''' parameters in slot 0 and the equation index in slot 1 of Asm_Paramter.
    ''' </summary>
    Private Function Gradient_Equal_Dll(ByRef Er2() As Double, ByRef a() As Double, ByRef a0() As Double, ByRef da() As Double, ByRef Ey() As Double, ByRef LoopN As Integer, ByRef MinE As Double, ByRef IsCall As Boolean, ByRef R As Random) As Double
        Dim er_next As Double
        Dim er_pre As Double

        Dim da0 As Double
        Dim i As Integer, U As Integer, s As Integer

        Dim S1 As Double, Ey_i As Double, S_Err As Double
        U = a.Length - 1
        Asm_Paramter(0) = a

        S1 = 0
        For i = 0 To U
            a(i) = a0(i)
        Next
        ' With Dll_IsFun2, equations 0 to JackM - 1 come from DllFun and have their cost
        ' multiplied by penalty, and equation JackM comes from DLLFun2 on Asm_DiffParamters with
        ' an unweighted cost.
        If Dll_IsFun2 Then
            Asm_DiffParamters(0) = a
            For s = 0 To JackM - 1
                Asm_Paramter(1) = s
                er_next = DllFun.DynamicInvoke(Asm_Paramter)
                Er2(s) = er_next
                '---------------------
                Asm_CostParamters(0) = Er2(s)
                Asm_CostParamters(1) = s
                Ey_i = Asm_CostFun.Invoke(Nothing, Asm_CostParamters) * penalty
                S1 += Ey_i
                Ey(s) = Ey_i
            Next
            ' After For s = 0 To JackM - 1 finishes, s equals JackM, so this last residual lands
            ' in Er2(JackM) and Ey(JackM).
            er_next = DLLFun2.DynamicInvoke(Asm_DiffParamters)
            Er2(s) = er_next
            '---------------------
            Asm_CostParamters(0) = Er2(s)
            Asm_CostParamters(1) = s
            Ey_i = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
            S1 += Ey_i
            Ey(s) = Ey_i
        Else
            For s = 0 To JackM
                Asm_Paramter(1) = s
                er_next = DllFun.DynamicInvoke(Asm_Paramter)
                Er2(s) = er_next
                Asm_CostParamters(0) = Er2(s)
                Asm_CostParamters(1) = s
                Ey_i = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
                S1 += Ey_i
                Ey(s) = Ey_i
            Next
        End If


        If S1 < Error_ Then
            Gradient_Equal_Dll = S1
            Exit Function
        End If

        Label_Error.Text = S1.ToString
        If IsCall Then
            If MinE > S1 Then
                Label_MinEr.Text = S1.ToString
            End If
        Else
            Label_MinEr.Text = S1.ToString
        End If

        Dim ts As Integer = LoopN
        Dim n As Integer

        For n = 1 To ts
            If IsRun = False Then
                Gradient_Equal_Dll = S1
                Exit Function
            End If

            Application.DoEvents()
            If IsCall = False Then
                Label_Loop.Text = n.ToString
            End If
            For i = 0 To U
                da(i) = 0
            Next
            If Dll_IsFun2 Then
                For s = 0 To JackM - 1
                    Asm_Paramter(1) = s
                    Asm_CostParamters(0) = Er2(s)
                    Asm_CostParamters(1) = s
                    ' Multiplying the derivative by penalty cancels the penalty already in Ey(s),
                    ' so penalty scales the reported cost but not the step. With penalty 10, cost
                    ' 3 and derivative 1.5, Ey(s) is 30 and the ratio is 30 / 15 = 2, the same as
                    ' without the penalty.
                    er_pre = penalty * Asm_Cost_DFun.Invoke(Nothing, Asm_CostParamters)
                    ' Ey is overwritten with the ratio, which works only because the evaluation
                    ' after the update rewrites every Ey entry before it is read again.
                    Ey(s) /= er_pre
                    For i = 0 To U
                        da(i) += Ey(s) / Fun_Diff_Dll(a, i, Asm_Paramter)
                    Next
                Next
                ' s is again JackM after the loop, so this handles the DLLFun2 equation with its
                ' own Fun_Diff_Dll2 divisor and no penalty.
                Asm_CostParamters(0) = Er2(s)
                Asm_CostParamters(1) = s
                er_pre = Asm_Cost_DFun.Invoke(Nothing, Asm_CostParamters)

                Ey(s) /= er_pre

                For i = 0 To U
                    da(i) += Ey(s) / Fun_Diff_Dll2(a, i, Asm_DiffParamters)
                Next
            Else
                For s = 0 To JackM
                    Asm_Paramter(1) = s
                    Asm_CostParamters(0) = Er2(s)
                    Asm_CostParamters(1) = s
                    er_pre = Asm_Cost_DFun.Invoke(Nothing, Asm_CostParamters)
                    Ey(s) /= er_pre
                    For i = 0 To U
                        da(i) += Ey(s) / Fun_Diff_Dll(a, i, Asm_Paramter)
                    Next
                Next
            End If

            For i = 0 To U
                ' Both branches average over JackM + 1 terms, then clamp to the bounds as in
                ' Gradient_Equal.
                da(i) /= JackM + 1
                da0 = a(i) - da(i)
                If da0 > A_Max(i) Then
                    da0 = (A_Max(i) - a(i)) * (0.2 * R.NextDouble() + 0.8)
                    a(i) += da0
                ElseIf da0 < A_Min(i) Then
                    da0 = (A_Min(i) - a(i)) * (0.2 * R.NextDouble() + 0.8)
                    a(i) += da0
                Else
                    a(i) = da0
                End If
            Next

            S_Err = 0
            If Dll_IsFun2 Then
                For s = 0 To JackM - 1
                    Asm_Paramter(1) = s
                    er_next = DllFun.DynamicInvoke(Asm_Paramter)
                    Er2(s) = er_next
                    '--------------------
                    Asm_CostParamters(0) = Er2(s)
                    Asm_CostParamters(1) = s
                    Ey_i = Asm_CostFun.Invoke(Nothing, Asm_CostParamters) * penalty
                    S_Err += Ey_i
                    Ey(s) = Ey_i
                Next
                er_next = DLLFun2.DynamicInvoke(Asm_DiffParamters)
                Er2(s) = er_next
                '----------------------  
                Asm_CostParamters(0) = Er2(s)
                Asm_CostParamters(1) = JackM
                Ey_i = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
                S_Err += Ey_i
                Ey(JackM) = Ey_i
            Else
                For s = 0 To JackM
                    Asm_Paramter(1) = s
                    er_next = DllFun.DynamicInvoke(Asm_Paramter)
                    Er2(s) = er_next
                    Asm_CostParamters(0) = Er2(s)
                    Asm_CostParamters(1) = s
                    Ey_i = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
                    S_Err += Ey_i
                    Ey(s) = Ey_i
                Next
            End If

            Label_Error.Text = S_Err.ToString
            If (S_Err >= S1) Then
                If IsCall Then
                    Gradient_Equal_Dll = S1
                    Exit Function
                End If
            Else
                S1 = S_Err
                If IsCall = False Then
                    Label_MinEr.Text = S1.ToString
                Else
                    If (S1 < MinE) Then
                        Label_MinEr.Text = S1.ToString
                    End If
                End If
                For i = 0 To U
                    a0(i) = a(i)
                Next
                If S1 <= Error_ Then
                    Gradient_Equal_Dll = S1
                    Exit Function
                End If
            End If
        Next
        Gradient_Equal_Dll = S1
    End Function


    ''' <summary>
    ''' Curve-fit version over PMath.m samples. Asm_Fun gives each sample residual through
    ''' Asm_Paramter (slot 1 the parameters, slot 2 the sample index). Asm_Diff gives the divisor
    ''' for each sample and parameter through Asm_DiffParamters (slot 2 the sample, slot 3 the
    ''' parameter index). Er2 and Ey need at least PMath.m entries.
    ''' </summary>
    Private Function Gradient_nlinFit(ByRef a() As Double, ByRef Er2() As Double, ByRef a0() As Double, ByRef da() As Double, ByRef Ey() As Double, ByRef LoopN As Integer, ByRef MinE As Double, ByRef IsCall As Boolean, ByRef R As Random) As Double
        Dim er_next As Double
        Dim er_pre As Double

        Dim da0 As Double
        Dim i As Integer, U As Integer, s As Integer

        Dim S1 As Double, Ey_i As Double, S_Err As Double
        U = a.Length - 1
        ' Both argument arrays hold the same array a, so the in-place updates reach Asm_Fun and
        ' Asm_Diff without reassigning the slots.
        Asm_Paramter(1) = a
        Asm_DiffParamters(1) = a
        S1 = 0

        Dim MS As Integer = PMath.m - 1
        For i = 0 To U
            a(i) = a0(i)
        Next
        For s = 0 To MS
            Asm_Paramter(2) = s
            er_next = Asm_Fun.Invoke(Nothing, Asm_Paramter)
            Er2(s) = er_next
            '---------------------
            Asm_CostParamters(0) = Er2(s)
            Asm_CostParamters(1) = s
            Ey_i = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
            Ey(s) = Ey_i
            S1 += Ey_i
        Next

        If S1 < Error_ Then
            Gradient_nlinFit = S1
            Exit Function
        End If

        Label_Error.Text = S1.ToString
        If IsCall Then
            If MinE > S1 Then
                Label_MinEr.Text = S1.ToString
            End If
        Else
            Label_MinEr.Text = S1.ToString
        End If

        Dim ts As Integer = LoopN
        Dim n As Integer


        For n = 1 To ts

            If IsRun = False Then
                Gradient_nlinFit = S1
                Exit Function
            End If

            Application.DoEvents()
            If IsCall = False Then
                Label_Loop.Text = n.ToString
            End If

            For i = 0 To U
                da(i) = 0
            Next
            For s = 0 To MS
                Asm_DiffParamters(2) = s
                '----------------------
                Asm_CostParamters(0) = Er2(s)
                Asm_CostParamters(1) = s
                er_pre = Asm_Cost_DFun.Invoke(Nothing, Asm_CostParamters)
                ' Ey(s) becomes cost over cost derivative, and each parameter's step adds that
                ' ratio divided by Asm_Diff's value. Ey is rewritten by the evaluation below.
                Ey(s) /= er_pre
                For i = 0 To U
                    Asm_DiffParamters(3) = i
                    da(i) += Ey(s) / Asm_Diff.Invoke(Nothing, Asm_DiffParamters)
                Next
            Next
            For i = 0 To U
                ' Divides by the sample count rather than by JackM, so the step is the mean over
                ' the samples.
                da(i) /= PMath.m

                da0 = a(i) - da(i)
                If da0 > A_Max(i) Then
                    da0 = (A_Max(i) - a(i)) * (0.2 * R.NextDouble() + 0.8)
                    a(i) += da0
                ElseIf da0 < A_Min(i) Then
                    da0 = (A_Min(i) - a(i)) * (0.2 * R.NextDouble() + 0.8)
                    a(i) += da0
                Else
                    a(i) = da0
                End If
            Next
            S_Err = 0
            For s = 0 To MS
                Asm_Paramter(2) = s
                er_next = Asm_Fun.Invoke(Nothing, Asm_Paramter)
                Er2(s) = er_next
                '-----------------------------------------------
                Asm_CostParamters(0) = Er2(s)
                Asm_CostParamters(1) = s
                Ey_i = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
                Ey(s) = Ey_i
                S_Err += Ey_i
            Next
            Label_Error.Text = S_Err.ToString
            If (S_Err >= S1) Then
                If IsCall Then
                    Gradient_nlinFit = S1
                    Exit Function
                End If
            Else
                S1 = S_Err
                If IsCall = False Then
                    Label_MinEr.Text = S1.ToString
                Else
                    If (S1 < MinE) Then
                        Label_MinEr.Text = S1.ToString
                    End If
                End If
                For i = 0 To U
                    a0(i) = a(i)
                Next
                If S1 <= Error_ Then
                    Gradient_nlinFit = S1
                    Exit Function
                End If
            End If
        Next
        Gradient_nlinFit = S1
    End Function

    ''' <summary>
    ''' Runs the same search as Gradient_nlinFit, but the divisors come from Fun_Diff on
    ''' Asm_Paramter, and any NaN or infinite residual stops the run.
    ''' </summary>
    Private Function Gradient_nlinFit2(ByRef a() As Double, ByRef Er2() As Double, ByRef a0() As Double, ByRef da() As Double, ByRef Ey() As Double, ByRef LoopN As Integer, ByRef MinE As Double, ByRef IsCall As Boolean, ByRef R As Random) As Double
        Dim er_next As Double
        Dim er_pre As Double

        Dim da0 As Double
        Dim i As Integer, U As Integer, s As Integer

        Dim S1 As Double, Ey_i As Double, S_Err As Double
        U = a.Length - 1
        Asm_Paramter(1) = a
        S1 = 0

        Dim MS As Integer = PMath.m - 1
        For i = 0 To U
            a(i) = a0(i)
        Next
        For s = 0 To MS
            Asm_Paramter(2) = s
            er_next = Asm_Fun.Invoke(Nothing, Asm_Paramter)
            ' A non-finite residual at the starting point returns 1.0E+200 at once, leaving a0
            ' unchanged and only the earlier entries of Er2 and Ey refreshed.
            If Double.IsNaN(er_next) Or Double.IsInfinity(er_next) Then
                S1 = 1.0E+200
                Gradient_nlinFit2 = S1
                Exit Function
            Else
                Er2(s) = er_next
                '---------------------
                Asm_CostParamters(0) = er_next
                Asm_CostParamters(1) = s
                Ey_i = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
                Ey(s) = Ey_i
                S1 += Ey_i
            End If

        Next

        If S1 < Error_ Then
            Gradient_nlinFit2 = S1
            Exit Function
        End If

        Label_Error.Text = S1.ToString
        If IsCall Then
            If MinE > S1 Then
                Label_MinEr.Text = S1.ToString
            End If
        Else
            Label_MinEr.Text = S1.ToString
        End If

        Dim ts As Integer = LoopN
        Dim n As Integer


        For n = 1 To ts

            If IsRun = False Then
                Gradient_nlinFit2 = S1
                Exit Function
            End If

            Application.DoEvents()
            If IsCall = False Then
                Label_Loop.Text = n.ToString
            End If

            For i = 0 To U
                da(i) = 0
            Next
            For s = 0 To MS
                Asm_Paramter(2) = s
                '----------------------
                Asm_CostParamters(0) = Er2(s)
                Asm_CostParamters(1) = s
                er_pre = Asm_Cost_DFun.Invoke(Nothing, Asm_CostParamters)
                Ey(s) /= er_pre
                For i = 0 To U
                    da(i) += Ey(s) / Fun_Diff(a, i, Asm_Paramter)
                Next
            Next
            For i = 0 To U
                da(i) /= PMath.m

                da0 = a(i) - da(i)
                If da0 > A_Max(i) Then
                    da0 = (A_Max(i) - a(i)) * (0.2 * R.NextDouble() + 0.8)
                    a(i) += da0
                ElseIf da0 < A_Min(i) Then
                    da0 = (A_Min(i) - a(i)) * (0.2 * R.NextDouble() + 0.8)
                    a(i) += da0
                Else
                    a(i) = da0
                End If
            Next
            S_Err = 0
            ' Each residual is checked before it reaches Asm_CostFun, so a NaN or infinity from
            ' Asm_Fun is never costed or summed.
            For s = 0 To MS
                Asm_Paramter(2) = s
                er_next = Asm_Fun.Invoke(Nothing, Asm_Paramter)
                If Double.IsNaN(er_next) Or Double.IsInfinity(er_next) Then
                    ' A non-finite value ends the run here, and a0 keeps the best point found so
                    ' far.
                    S_Err = 1.0E+200
                    Gradient_nlinFit2 = S1
                    Exit Function
                Else
                    Er2(s) = er_next
                    '-----------------------------------------------
                    Asm_CostParamters(0) = er_next
                    Asm_CostParamters(1) = s
                    Ey_i = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
                    Ey(s) = Ey_i
                    S_Err += Ey_i
                End If
            Next
            Label_Error.Text = S_Err.ToString
            If (S_Err >= S1) Then
                If IsCall Then
                    Gradient_nlinFit2 = S1
                    Exit Function
                End If
            Else
                S1 = S_Err
                If IsCall = False Then
                    Label_MinEr.Text = S1.ToString
                Else
                    If (S1 < MinE) Then
                        Label_MinEr.Text = S1.ToString
                    End If
                End If
                For i = 0 To U
                    a0(i) = a(i)
                Next
                If S1 <= Error_ Then
                    Gradient_nlinFit2 = S1
                    Exit Function
                End If
            End If
        Next
        Gradient_nlinFit2 = S1
    End Function


End Class
