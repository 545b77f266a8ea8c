' Fits a parameter vector by a damped Gauss–Newton (Levenberg–Marquardt) loop, in three variants
' that differ in how model values and derivative columns are obtained: reflected methods with a
' derivative method, reflected equations with Fun_Diff, or loaded delegates with Fun_Diff_Dll.
' Each variant starts from A0, writes the lowest-cost parameters seen back into A0, keeps steps
' within A_Min and A_Max, and reports progress in Label_Loop, Label_Error and Label_MinEr. The
' working parameter array is placed into shared argument arrays before the loop, so every later
' call sees the current values. The Jacobian is rebuilt only every MMax iterations, while
' residuals and cost are evaluated on every iteration.
Imports MathSwordDraw.DrawFunction
Imports System
Imports System.Math
Imports System.Reflection.MethodInfo
Imports Microsoft.VisualBasic

Partial Public Class FormGAnlinfit
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Minimizes the summed cost over PMath.m points. Each point's cost is Asm_CostFun applied to
    ''' the model value from Asm_Fun, its residual is the negated cost, and its Jacobian row is the
    ''' model derivative times Asm_Cost_DFun (chain rule). Each iteration solves (J^T J + QqX I)
    ''' Delta = J^T r and moves the parameters. It ends on reaching Error_, on IsRun turning False,
    ''' on a tiny step, after LoopSum + 1 iterations, or when damping passes 1e6.
    ''' </summary>
    Private Sub LM_Fun()
        ' Arrays start with one element and are resized below once the parameter and point counts
        ' are known.
        Dim Jack(,) As Double = New Double(0, 0) {}
        Dim M1(,) As Double = New Double(0, 0) {}
        Dim M2() As Double = New Double(0) {}
        Dim Jacki(,) As Double = New Double(0, 0) {}
        Dim Delta_X(0), Y_Real(0), Y_Fun(0) As Double
        Dim rd As Random = New Random(Environment.TickCount)
        Dim Y_ReadOnly As Integer = PMath.K1.Length \ PMath.m - 1
        Dim M_t As Integer = A0.Length - 1
        Dim ii As Integer
        Dim ict As Integer
        Dim Z, QqX, Fx, Min_Fx, kt1 As Double
        Dim kk, ik, ic, M_y As Integer
        Dim iPiv() As Integer = New Integer(0) {}

        ' Jack has one row per point and one column per parameter. Y_Fun is the working parameter
        ' vector, not a model output.
        ReDim Jack(PMath.m - 1, M_t), M1(M_t, M_t), M2(M_t), Delta_X(M_t), Y_Real(PMath.m - 1), Y_Fun(M_t)
        '雅可比 一阶导数  A0, A_Max, A_Min,
        If IsMathSolve = 1 Then
            ' Pivot storage is used only by MathSove_nlinFit. The other two paths use Jacki for
            ' the Cholesky factor.
            ReDim iPiv(M_t)
        Else
            ReDim Jacki(M_t, M_t)
        End If
        ' Sentinel so that the first evaluated cost always counts as the best.
        Min_Fx = 1.0E+200
        ' The same Y_Fun array is placed in both argument arrays. Filling it below and changing it
        ' after each step is therefore seen by every later Invoke without reassigning the slots.
        Asm_Paramter(1) = Y_Fun
        Asm_DiffParamters(1) = Y_Fun
        M_y = PMath.m - 1
        For ik = 0 To M_t
            Y_Fun(ik) = A0(ik)
        Next

        ' ic counts iterations since the last Jacobian rebuild, and 1 means rebuild now. With MMax
        ' = 3 it runs 1, 2, 3, 1, …, so the Jacobian is rebuilt on iterations 0, 3, 6 and reused
        ' in between.
        ic = 1
        For ict = 0 To LoopSum
            Label_Loop.Text = ict.ToString
            ' DoEvents keeps the form responsive and lets the UI clear IsRun, which is checked
            ' further down.
            Application.DoEvents()
            Fx = 0
            If ic = 1 Then
                For ii = 0 To M_y
                    ' Slot 2 selects the data point. Asm_DiffParamters(3) below selects which
                    ' parameter the derivative is taken against.
                    Asm_Paramter(2) = ii
                    Asm_DiffParamters(2) = ii
                    Z = CDbl(Asm_Fun.Invoke(Nothing, Asm_Paramter))
                    Asm_CostParamters(0) = Z
                    Asm_CostParamters(1) = ii
                    Z = CDbl(Asm_CostFun.Invoke(Nothing, Asm_CostParamters))
                    Fx += Z
                    ' The residual is the negated cost, so the solved step moves toward a lower
                    ' cost.
                    Y_Real(ii) = -Z
                    ' Z now holds the cost derivative at this point and scales every column of the
                    ' row.
                    Z = CDbl(Asm_Cost_DFun.Invoke(Nothing, Asm_CostParamters))
                    For ik = 0 To M_t
                        Asm_DiffParamters(3) = ik
                        Jack(ii, ik) = CDbl(Asm_Diff.Invoke(Nothing, Asm_DiffParamters) * Z)
                    Next
                Next
            Else
                ' Without a rebuild, only residuals and Fx are recomputed. Jack keeps the rows
                ' from the last rebuild.
                For ii = 0 To M_y
                    Asm_Paramter(2) = ii
                    Z = CDbl(Asm_Fun.Invoke(Nothing, Asm_Paramter))
                    Asm_CostParamters(0) = Z
                    Asm_CostParamters(1) = ii
                    Z = CDbl(Asm_CostFun.Invoke(Nothing, Asm_CostParamters))
                    Fx += Z
                    Y_Real(ii) = -Z
                Next
            End If
            ' Fx is the cost at the current Y_Fun, before this iteration's step. Steps are taken
            ' whether or not the cost fell, so only A0 keeps the best point. Because of <=, a
            ' later point with an equal cost replaces an earlier one.
            If Fx <= Min_Fx Then
                For ik = 0 To M_t
                    A0(ik) = Y_Fun(ik)
                Next
                Min_Fx = Fx
                Label_MinEr.Text = Min_Fx.ToString

                ' The early exit happens only when a new best is also within Error_.
                If Fx <= Error_ Then
                    Exit For
                End If

            End If
            Label_Error.Text = Fx.ToString
            If IsRun = False Then
                Exit For ' 立即停止
            End If

            ' M1 is symmetric, so only entries with ik >= ii are summed and then mirrored. It is
            ' rebuilt only on rebuild iterations.
            If ic = 1 Then
                For ii = 0 To M_t
                    For ik = ii To M_t
                        Z = 0
                        For kk = 0 To M_y
                            Z += Jack(kk, ii) * Jack(kk, ik)
                        Next
                        M1(ik, ii) = Z
                        M1(ii, ik) = Z
                    Next
                    ' J^T r is recomputed on every iteration in both branches. The residuals
                    ' change, and the built-in Cholesky path below overwrites M2 with the
                    ' solution.
                    Z = 0
                    For kk = 0 To M_y
                        Z += Jack(kk, ii) * Y_Real(kk)
                    Next
                    M2(ii) = Z
                Next
            Else
                ' Here M1 stays as the last solve left it, including whatever damping was added to
                ' its diagonal.
                For ii = 0 To M_t
                    Z = 0
                    For kk = 0 To M_y
                        Z += Jack(kk, ii) * Y_Real(kk)
                    Next
                    M2(ii) = Z
                Next
            End If
            ' Damping starts at zero, so a plain Gauss–Newton step is tried first.
            QqX = 0
            Do
                For ii = 0 To M_t
                    ' M1 is not restored between retries, so the added amounts accumulate. On the
                    ' built-in Cholesky path, retries add 0.01, 0.08 and 0.64, so the diagonal has
                    ' grown by 0.73 on the fourth attempt.
                    M1(ii, ii) += QqX
                Next

                If IsMathSolve = 1 Then
                    ' A False return counts as a failed solve. Damping then goes 0.1, 0.8, 6.4, …
                    ' up to 1677721.6. A further failure after that ends the whole fit, not just
                    ' this retry loop.
                    If My.Forms.FormNumber.Run_Function.MathSove_nlinFit(M1, M2, M_t, Delta_X, iPiv) = True Then

                        Exit Do
                    Else
                        If QqX = 0 Then
                            QqX = 0.1
                        Else
                            If QqX > 1000000.0 Then Exit For
                            QqX *= 8
                        End If
                    End If
                ElseIf IsMathSolve = 2 Then
                    ' This path makes a single attempt with no damping retry.
                    My.Forms.FormNumber.Run_Function.SolveByLLT(M1, M2, Delta_X)
                    Exit Do
                Else
                    ' Cholesky factorization M1 = L L^T, with L stored in the lower triangle of
                    ' Jacki. A non-positive pivot means M1 is not positive definite, and control
                    ' jumps to label 10 to add damping.
                    If M1(0, 0) <= 0 Then
                        GoTo 10
                    End If
                    Jacki(0, 0) = Math.Sqrt(M1(0, 0))
                    For ii = 1 To M_t
                        kt1 = M1(ii, ii)
                        ' Each off-diagonal entry subtracts the dot product of the already
                        ' computed parts of rows ii and ik, then divides by row ik's pivot. kt1
                        ' collects what remains for the diagonal.
                        For ik = 0 To ii - 1
                            Z = M1(ii, ik)
                            For kk = 0 To ik - 1
                                Z -= Jacki(ii, kk) * Jacki(ik, kk)
                            Next
                            Z /= Jacki(ik, ik)
                            kt1 -= Z ^ 2
                            Jacki(ii, ik) = Z
                        Next
                        If kt1 <= 0 Then
                            GoTo 10
                        End If
                        Jacki(ii, ii) = Math.Sqrt(kt1)
                    Next
                    ' Forward substitution solves L y = M2, storing y in Delta_X.
                    For ii = 0 To M_t
                        Z = M2(ii)
                        For ik = 0 To ii - 1
                            Z -= Jacki(ii, ik) * Delta_X(ik)
                        Next
                        Delta_X(ii) = Z / Jacki(ii, ii)
                    Next
                    ' Back substitution solves L^T x = y. It writes x into M2, overwriting the
                    ' right-hand side, and x is then copied into Delta_X.
                    For ii = M_t To 0 Step -1
                        Z = Delta_X(ii)
                        For ik = ii + 1 To M_t
                            Z -= Jacki(ik, ii) * M2(ik)
                        Next
                        M2(ii) = Z / Jacki(ii, ii)
                    Next
                    For ii = 0 To M_t
                        Delta_X(ii) = M2(ii)
                    Next
                    Exit Do
10:
                    ' Damping starts at 0.01 here rather than 0.1. Growing eightfold, the last
                    ' value tried is 1342177.28 before the fit stops.
                    If QqX = 0 Then
                        QqX = 0.01
                    Else
                        If QqX > 1000000.0 Then
                            Exit For
                        End If
                        QqX *= 8
                    End If
                End If



            Loop
            ' Fx is reused here as the sum of absolute step components, which is the stopping
            ' measure below.
            Z = 0
            Fx = 0
            For ii = 0 To M_t
                Fx += Math.Abs(Delta_X(ii))
                kt1 = Y_Fun(ii) + Delta_X(ii)
                ' A step past a bound is replaced by a move 80 to 100 percent of the way toward
                ' that bound, with the fraction drawn at random. For example, Y_Fun = 1, Delta = 5
                ' and A_Max = 3 give a value between 2.6 and 3.0. A parameter that starts inside
                ' its bounds therefore stays inside.
                If kt1 > A_Max(ii) Then
                    kt1 = Y_Fun(ii) + (A_Max(ii) - Y_Fun(ii)) * (0.8 + 0.2 * rd.NextDouble)
                ElseIf kt1 < A_Min(ii) Then
                    kt1 = Y_Fun(ii) + (A_Min(ii) - Y_Fun(ii)) * (0.8 + 0.2 * rd.NextDouble)
                End If
                Y_Fun(ii) = kt1
            Next

            ' The fit stops when the summed step is below 1e-12. These last moved parameters are
            ' not evaluated, so A0 keeps the best point found earlier.
            If Fx < 10 ^ -12 Then
                Exit For
            End If
            ' Advances the rebuild counter, wrapping back to 1 after MMax.
            If ic >= MMax Then
                ic = 1
            Else
                ic += 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same scheme as LM_Fun, with JackM + 1 points. Parameters and the point index pass through
    ''' Asm_Equation, and derivative columns come from Fun_Diff instead of a separate derivative
    ''' method.
    ''' </summary>
    Private Sub LM_Fun_Equation()
        Dim Jack(,) As Double = New Double(0, 0) {}
        Dim M1(,) As Double = New Double(0, 0) {}
        Dim M2() As Double = New Double(0) {}
        Dim Jacki(,) As Double = New Double(0, 0) {}
        Dim Delta_X(0), Y_Real(0), Y_Fun(0) As Double
        Dim rd As Random = New Random(Environment.TickCount)
        Dim M_t As Integer = A0.Length - 1
        Dim ii As Integer
        Dim ict As Integer
        Dim Z, QqX, Fx, Min_Fx, kt1 As Double
        Dim kk, ik, ic As Integer
        Dim iPiv() As Integer = New Integer(0) {}

        ' Rows run from 0 to JackM inclusive, so JackM is the last point index, not a count.
        ReDim Jack(JackM, M_t), M1(M_t, M_t), M2(M_t), Delta_X(M_t), Y_Real(JackM), Y_Fun(M_t)
        '雅可比 一阶导数 A0, A_Max, A_Min,
        If IsMathSolve = 1 Then
            ReDim iPiv(M_t)
        Else
            ReDim Jacki(M_t, M_t)
        End If
        Min_Fx = 1.0E+200
        ' Only slot 0 holds the shared parameter array. Slot 1 is rewritten with each point index.
        Asm_Equation(0) = Y_Fun
        For ik = 0 To M_t
            Y_Fun(ik) = A0(ik)
        Next

        ic = 1
        For ict = 0 To LoopSum
            Label_Loop.Text = ict.ToString
            Application.DoEvents()
            Fx = 0
            If ic = 1 Then
                For ii = 0 To JackM
                    Asm_Equation(1) = ii
                    Z = CDbl(Asm_Fun.Invoke(Nothing, Asm_Equation))
                    Asm_CostParamters(0) = Z
                    Asm_CostParamters(1) = ii
                    Z = CDbl(Asm_CostFun.Invoke(Nothing, Asm_CostParamters))
                    Fx += Z
                    Y_Real(ii) = -Z
                    Z = CDbl(Asm_Cost_DFun.Invoke(Nothing, Asm_CostParamters))
                    For ik = 0 To M_t
                        ' Fun_Diff receives the live parameter array and the argument array, so
                        ' its result reflects Y_Fun as of this iteration.
                        Jack(ii, ik) = Fun_Diff(Y_Fun, ik, Asm_Equation) * Z
                    Next
                Next
            Else
                ' Between rebuilds, Jack keeps its rows and only the residuals are refreshed.
                For ii = 0 To JackM
                    Asm_Equation(1) = ii
                    Z = CDbl(Asm_Fun.Invoke(Nothing, Asm_Equation))
                    Asm_CostParamters(0) = Z
                    Asm_CostParamters(1) = ii
                    Z = CDbl(Asm_CostFun.Invoke(Nothing, Asm_CostParamters))
                    Fx += Z
                    Y_Real(ii) = -Z
                Next
            End If
            ' Best tracking is as in LM_Fun: A0 holds the lowest-cost evaluated parameters.
            If Fx <= Min_Fx Then
                For ik = 0 To M_t
                    A0(ik) = Y_Fun(ik)
                Next
                Min_Fx = Fx
                Label_MinEr.Text = Min_Fx.ToString

                If Fx <= Error_ Then
                    Exit For
                End If

            End If
            Label_Error.Text = Fx.ToString
            If IsRun = False Then
                Exit For ' 立即停止
            End If

            ' Normal equations built over JackM + 1 rows, with the mirrored upper triangle as
            ' before.
            If ic = 1 Then
                For ii = 0 To M_t
                    For ik = ii To M_t
                        Z = 0
                        For kk = 0 To JackM
                            Z += Jack(kk, ii) * Jack(kk, ik)
                        Next
                        M1(ik, ii) = Z
                        M1(ii, ik) = Z
                    Next
                    Z = 0
                    For kk = 0 To JackM
                        Z += Jack(kk, ii) * Y_Real(kk)
                    Next
                    M2(ii) = Z
                Next
            Else
                For ii = 0 To M_t
                    Z = 0
                    For kk = 0 To JackM
                        Z += Jack(kk, ii) * Y_Real(kk)
                    Next
                    M2(ii) = Z
                Next
            End If
            ' Damping restarts at zero on every iteration, and the same accumulation and 1e6
            ' cut-off as in LM_Fun apply.
            QqX = 0
            Do
                For ii = 0 To M_t
                    M1(ii, ii) += QqX
                Next

                If IsMathSolve = 1 Then
                    If My.Forms.FormNumber.Run_Function.MathSove_nlinFit(M1, M2, M_t, Delta_X, iPiv) = True Then

                        Exit Do
                    Else
                        If QqX = 0 Then
                            QqX = 0.1
                        Else
                            If QqX > 1000000.0 Then Exit For
                            QqX *= 8
                        End If
                    End If
                ElseIf IsMathSolve = 2 Then
                    My.Forms.FormNumber.Run_Function.SolveByLLT(M1, M2, Delta_X)
                    Exit Do
                Else
                    ' Built-in Cholesky factorization and two triangular solves, identical to
                    ' LM_Fun.
                    If M1(0, 0) <= 0 Then
                        GoTo 10
                    End If
                    Jacki(0, 0) = Math.Sqrt(M1(0, 0))
                    For ii = 1 To M_t
                        kt1 = M1(ii, ii)
                        For ik = 0 To ii - 1
                            Z = M1(ii, ik)
                            For kk = 0 To ik - 1
                                Z -= Jacki(ii, kk) * Jacki(ik, kk)
                            Next
                            Z /= Jacki(ik, ik)
                            kt1 -= Z ^ 2
                            Jacki(ii, ik) = Z
                        Next
                        If kt1 <= 0 Then
                            GoTo 10
                        End If
                        Jacki(ii, ii) = Math.Sqrt(kt1)
                    Next
                    For ii = 0 To M_t
                        Z = M2(ii)
                        For ik = 0 To ii - 1
                            Z -= Jacki(ii, ik) * Delta_X(ik)
                        Next
                        Delta_X(ii) = Z / Jacki(ii, ii)
                    Next
                    For ii = M_t To 0 Step -1
                        Z = Delta_X(ii)
                        For ik = ii + 1 To M_t
                            Z -= Jacki(ik, ii) * M2(ik)
                        Next
                        M2(ii) = Z / Jacki(ii, ii)
                    Next
                    For ii = 0 To M_t
                        Delta_X(ii) = M2(ii)
                    Next
                    Exit Do
10:
                    If QqX = 0 Then
                        QqX = 0.01
                    Else
                        If QqX > 1000000.0 Then
                            Exit For
                        End If
                        QqX *= 8
                    End If
                End If



            Loop
            Z = 0
            Fx = 0
            ' The bounded update and step-size measure match LM_Fun.
            For ii = 0 To M_t
                Fx += Math.Abs(Delta_X(ii))
                kt1 = Y_Fun(ii) + Delta_X(ii)
                If kt1 > A_Max(ii) Then
                    kt1 = Y_Fun(ii) + (A_Max(ii) - Y_Fun(ii)) * (0.8 + 0.2 * rd.NextDouble)
                ElseIf kt1 < A_Min(ii) Then
                    kt1 = Y_Fun(ii) + (A_Min(ii) - Y_Fun(ii)) * (0.8 + 0.2 * rd.NextDouble)
                End If
                Y_Fun(ii) = kt1
            Next

            ' Stops on a vanishing step. Otherwise the rebuild counter advances.
            If Fx < 10 ^ -12 Then
                Exit For
            End If
            If ic >= MMax Then
                ic = 1
            Else
                ic += 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same scheme, driven by delegates called through DynamicInvoke. When Dll_IsFun2 is set, rows
    ''' 0 to JackM - 1 come from DllFun with their cost multiplied by penalty. The final row JackM
    ''' then comes from DLLFun2 through Asm_DiffParamters, without that factor. Otherwise all JackM
    ''' + 1 rows come from DllFun.
    ''' </summary>
    Private Sub LM_Fun_Equation_DLL()
        Dim Jack(,) As Double = New Double(0, 0) {}
        Dim M1(,) As Double = New Double(0, 0) {}
        Dim M2() As Double = New Double(0) {}
        Dim Jacki(,) As Double = New Double(0, 0) {}
        Dim Delta_X(0), Y_Real(0), Y_Fun(0) As Double
        Dim rd As Random = New Random(Environment.TickCount)
        Dim M_t As Integer = A0.Length - 1
        Dim ii As Integer
        Dim ict As Integer
        Dim Z, QqX, Fx, Min_Fx, kt1 As Double
        Dim kk, ik, ic As Integer
        Dim iPiv() As Integer = New Integer(0) {}

        ReDim Jack(JackM, M_t), M1(M_t, M_t), M2(M_t), Delta_X(M_t), Y_Real(JackM), Y_Fun(M_t)
        '雅可比 一阶导数 A0, A_Max, A_Min,
        If IsMathSolve = 1 Then
            ReDim iPiv(M_t)
        Else
            ReDim Jacki(M_t, M_t)
        End If
        Min_Fx = 1.0E+200
        ' Y_Fun is shared in slot 0 of each argument array in use. Asm_DiffParamters receives it
        ' only when the second delegate is active.
        Asm_Paramter(0) = Y_Fun
        If Dll_IsFun2 = True Then
            Asm_DiffParamters(0) = Y_Fun
        End If
        For ik = 0 To M_t
            Y_Fun(ik) = A0(ik)
        Next

        ic = 1
        For ict = 0 To LoopSum
            Label_Loop.Text = ict.ToString
            Application.DoEvents()
            Fx = 0
            If ic = 1 Then
                If Dll_IsFun2 = True Then
                    ' Only rows up to JackM - 1 are filled here, leaving row JackM for DLLFun2.
                    For ii = 0 To JackM - 1
                        Asm_Paramter(1) = ii
                        Z = CDbl(DllFun.DynamicInvoke(Asm_Paramter))
                        Asm_CostParamters(0) = Z
                        Asm_CostParamters(1) = ii
                        ' penalty scales both the cost added to Fx and the residual stored for
                        ' these rows.
                        Z = CDbl(Asm_CostFun.Invoke(Nothing, Asm_CostParamters) * penalty)
                        Fx += Z
                        Y_Real(ii) = -Z
                        Z = CDbl(Asm_Cost_DFun.Invoke(Nothing, Asm_CostParamters))
                        For ik = 0 To M_t
                            Jack(ii, ik) = Fun_Diff_Dll(Y_Fun, ik, Asm_Paramter) * Z
                        Next
                    Next
                    ' After the For loop ii equals JackM, so the cost functions see this extra row
                    ' with index JackM.
                    Z = CDbl(DLLFun2.DynamicInvoke(Asm_DiffParamters))
                    Asm_CostParamters(0) = Z
                    Asm_CostParamters(1) = ii
                    Z = CDbl(Asm_CostFun.Invoke(Nothing, Asm_CostParamters))
                    Fx += Z
                    Y_Real(JackM) = -Z
                    Z = CDbl(Asm_Cost_DFun.Invoke(Nothing, Asm_CostParamters))
                    For ik = 0 To M_t
                        ' Fun_Diff_Dll2 works on Asm_DiffParamters, the argument array belonging
                        ' to DLLFun2.
                        Jack(JackM, ik) = Fun_Diff_Dll2(Y_Fun, ik, Asm_DiffParamters) * Z
                    Next
                Else
                    ' Without the second delegate, every row including JackM comes from DllFun,
                    ' and no penalty is applied.
                    For ii = 0 To JackM
                        Asm_Paramter(1) = ii
                        Z = CDbl(DllFun.DynamicInvoke(Asm_Paramter))
                        Asm_CostParamters(0) = Z
                        Asm_CostParamters(1) = ii
                        Z = CDbl(Asm_CostFun.Invoke(Nothing, Asm_CostParamters))
                        Fx += Z
                        Y_Real(ii) = -Z
                        Z = CDbl(Asm_Cost_DFun.Invoke(Nothing, Asm_CostParamters))
                        For ik = 0 To M_t
                            Jack(ii, ik) = Fun_Diff_Dll(Y_Fun, ik, Asm_Paramter) * Z
                        Next
                    Next
                End If
            Else
                If Dll_IsFun2 = True Then
                    For ii = 0 To JackM - 1
                        Asm_Paramter(1) = ii
                        Z = CDbl(DllFun.DynamicInvoke(Asm_Paramter))
                        Asm_CostParamters(0) = Z
                        Asm_CostParamters(1) = ii
                        Z = CDbl(Asm_CostFun.Invoke(Nothing, Asm_CostParamters) * penalty)
                        Fx += Z
                        Y_Real(ii) = -Z
                    Next
                    ' As above, ii is JackM here, so the extra row's residual lands in the last
                    ' slot of Y_Real.
                    Z = CDbl(DLLFun2.DynamicInvoke(Asm_DiffParamters))
                    Asm_CostParamters(0) = Z
                    Asm_CostParamters(1) = ii
                    Z = CDbl(Asm_CostFun.Invoke(Nothing, Asm_CostParamters))
                    Fx += Z
                    Y_Real(ii) = -Z
                Else
                    For ii = 0 To JackM
                        Asm_Paramter(1) = ii
                        Z = CDbl(DllFun.DynamicInvoke(Asm_Paramter))
                        Asm_CostParamters(0) = Z
                        Asm_CostParamters(1) = ii
                        Z = CDbl(Asm_CostFun.Invoke(Nothing, Asm_CostParamters))
                        Fx += Z
                        Y_Real(ii) = -Z
                    Next
                End If
            End If

            ' The best point is kept in A0 exactly as in the other two variants.
            If Fx <= Min_Fx Then
                For ik = 0 To M_t
                    A0(ik) = Y_Fun(ik)
                Next
                Min_Fx = Fx
                Label_MinEr.Text = Min_Fx.ToString

                If Fx <= Error_ Then
                    Exit For
                End If

            End If
            Label_Error.Text = Fx.ToString
            If IsRun = False Then
                Exit For ' 立即停止
            End If

            ' The normal equations always span rows 0 to JackM, whichever delegate filled them.
            If ic = 1 Then
                For ii = 0 To M_t
                    For ik = ii To M_t
                        Z = 0
                        For kk = 0 To JackM
                            Z += Jack(kk, ii) * Jack(kk, ik)
                        Next
                        M1(ik, ii) = Z
                        M1(ii, ik) = Z
                    Next
                    Z = 0
                    For kk = 0 To JackM
                        Z += Jack(kk, ii) * Y_Real(kk)
                    Next
                    M2(ii) = Z
                Next
            Else
                For ii = 0 To M_t
                    Z = 0
                    For kk = 0 To JackM
                        Z += Jack(kk, ii) * Y_Real(kk)
                    Next
                    M2(ii) = Z
                Next
            End If
            ' Damping retries, solver choice and the 1e6 cut-off match LM_Fun.
            QqX = 0
            Do
                For ii = 0 To M_t
                    M1(ii, ii) += QqX
                Next

                If IsMathSolve = 1 Then
                    If My.Forms.FormNumber.Run_Function.MathSove_nlinFit(M1, M2, M_t, Delta_X, iPiv) = True Then

                        Exit Do
                    Else
                        If QqX = 0 Then
                            QqX = 0.1
                        Else
                            If QqX > 1000000.0 Then Exit For
                            QqX *= 8
                        End If
                    End If
                ElseIf IsMathSolve = 2 Then
                    My.Forms.FormNumber.Run_Function.SolveByLLT(M1, M2, Delta_X)
                    Exit Do
                Else
                    ' Built-in Cholesky path. A non-positive pivot jumps to label 10 for more
                    ' damping.
                    If M1(0, 0) <= 0 Then
                        GoTo 10
                    End If
                    Jacki(0, 0) = Math.Sqrt(M1(0, 0))
                    For ii = 1 To M_t
                        kt1 = M1(ii, ii)
                        For ik = 0 To ii - 1
                            Z = M1(ii, ik)
                            For kk = 0 To ik - 1
                                Z -= Jacki(ii, kk) * Jacki(ik, kk)
                            Next
                            Z /= Jacki(ik, ik)
                            kt1 -= Z ^ 2
                            Jacki(ii, ik) = Z
                        Next
                        If kt1 <= 0 Then
                            GoTo 10
                        End If
                        Jacki(ii, ii) = Math.Sqrt(kt1)
                    Next
                    For ii = 0 To M_t
                        Z = M2(ii)
                        For ik = 0 To ii - 1
                            Z -= Jacki(ii, ik) * Delta_X(ik)
                        Next
                        Delta_X(ii) = Z / Jacki(ii, ii)
                    Next
                    For ii = M_t To 0 Step -1
                        Z = Delta_X(ii)
                        For ik = ii + 1 To M_t
                            Z -= Jacki(ik, ii) * M2(ik)
                        Next
                        M2(ii) = Z / Jacki(ii, ii)
                    Next
                    For ii = 0 To M_t
                        Delta_X(ii) = M2(ii)
                    Next
                    Exit Do
10:
                    ' The built-in path starts damping at 0.01, and the MathSove_nlinFit path
                    ' starts at 0.1.
                    If QqX = 0 Then
                        QqX = 0.01
                    Else
                        If QqX > 1000000.0 Then
                            Exit For
                        End If
                        QqX *= 8
                    End If
                End If



            Loop
            Z = 0
            Fx = 0
            ' Bounded update: an overshooting parameter moves 80 to 100 percent of the way to the
            ' bound it crossed.
            For ii = 0 To M_t
                Fx += Math.Abs(Delta_X(ii))
                kt1 = Y_Fun(ii) + Delta_X(ii)
                If kt1 > A_Max(ii) Then
                    kt1 = Y_Fun(ii) + (A_Max(ii) - Y_Fun(ii)) * (0.8 + 0.2 * rd.NextDouble)
                ElseIf kt1 < A_Min(ii) Then
                    kt1 = Y_Fun(ii) + (A_Min(ii) - Y_Fun(ii)) * (0.8 + 0.2 * rd.NextDouble)
                End If
                Y_Fun(ii) = kt1
            Next

            ' A summed step below 1e-12 ends the fit. Otherwise ic advances and wraps at MMax.
            If Fx < 10 ^ -12 Then
                Exit For
            End If
            If ic >= MMax Then
                ic = 1
            Else
                ic += 1
            End If
        Next
    End Sub


End Class
