Imports System.Text.RegularExpressions
Partial Public Class FormNumber
    Inherits Form

    ' Commands of Case_n (FormNumber.CaseN.vb): nonlinear fitting, solving and minimising. The
    ' expressions are compiled once by RunVBCode into a residual routine; one dispatcher
    ' (NLinRun) then runs a swarm, differential evolution or Levenberg-Marquardt search on it.

    Private Delegate Sub NLinFun_D(ByRef a() As Double, ByRef x() As Double, ByRef r() As Double)

    ''' <summary>Compiles exprs (in the unknowns a and the data columns x) to one routine; "l=r" becomes l-(r). plural: unknowns and results are complex (Plural).</summary>
    Private Function NLinCompile(ByVal exprs() As String, ByVal a() As String, ByVal x() As String, Optional ByVal plural As Boolean = False) As NLinFun_D
        Dim sb As New Text.StringBuilder("Public Sub SkNLin(ByRef sk_a() As Double, ByRef sk_x() As Double, ByRef sk_r() As Double)" & vbCrLf)
        For k As Integer = 0 To exprs.Length - 1
            Dim s As String = exprs(k).Trim
            Dim p As Integer = s.IndexOf("=")
            If p > 0 AndAlso Not s.Contains("==") Then s = s.Substring(0, p) & "-(" & s.Substring(p + 1) & ")"
            For i As Integer = 0 To a.Length - 1
                s = Regex.Replace(s, "\b" & Regex.Escape(a(i).Trim) & "\b", "#(" & i.ToString & ")", RegexOptions.IgnoreCase)
            Next
            For i As Integer = 0 To x.Length - 1
                If x(i).Trim <> "" Then s = Regex.Replace(s, "\b" & Regex.Escape(x(i).Trim) & "\b", "&(" & i.ToString & ")", RegexOptions.IgnoreCase)
            Next
            s = GetShortFunctionExpress(s)
            If plural Then
                s = Regex.Replace(s, "#\((\d+)\)", Function(m As Match) "New Plural(sk_a(" & (2 * CInt(m.Groups(1).Value)).ToString & "),sk_a(" & (2 * CInt(m.Groups(1).Value) + 1).ToString & "))")
                s = Regex.Replace(s, "\bi\b", "New Plural(0,1)")
                sb.AppendLine("Dim sk_p" & k.ToString & " As Plural = CType(" & s & ", Plural)")
                sb.AppendLine("sk_r(" & (2 * k).ToString & ")=sk_p" & k.ToString & ".Real : sk_r(" & (2 * k + 1).ToString & ")=sk_p" & k.ToString & ".Imag")
            Else
                sb.AppendLine("sk_r(" & k.ToString & ")=" & s.Replace("#", "sk_a").Replace("&", "sk_x"))
            End If
        Next
        sb.AppendLine("End Sub")
        Dim asm As Reflection.Assembly = Nothing
        Dim code As String = sb.ToString
        Dim ms As String = RunVBCode(code, asm, "")
        If ms <> "" OrElse asm Is Nothing Then
            DispContant("表达式有误:" & ms, False)
            Return Nothing
        End If
        Dim mi As Reflection.MethodInfo = asm.GetType("RunC.Test").GetMethod("SkNLin")
        Return CType([Delegate].CreateDelegate(GetType(NLinFun_D), mi), NLinFun_D)
    End Function

    ''' <summary>A number argument: empty text gives def, otherwise a literal or a 1×1 matrix.</summary>
    Private Function NLinNum(ByVal s As String, ByVal def As Double, ByVal k As Integer, ByRef v As Double) As Boolean
        If s Is Nothing OrElse s.Trim = "" Then v = def : Return True
        Return ArgDouble(s, k, v)
    End Function

    ''' <summary>An n-vector argument: empty gives def everywhere, a number or a 1-element matrix is broadcast, an n-element matrix or list is taken as is.</summary>
    Private Function NLinVec(ByVal s As String, ByVal n As Integer, ByVal def As Double, ByVal k As Integer, ByRef v() As Double) As Boolean
        ReDim v(n - 1)
        s = If(s, "").Trim
        Dim d As Double
        If s = "" OrElse GetDoubleFromVar(s, d) Then
            For i As Integer = 0 To n - 1 : v(i) = If(s = "", def, d) : Next
            Return True
        End If
        Dim t() As String = getSymMatrix(s).Split(","c)
        If t.Length = n Then
            For i As Integer = 0 To n - 1
                If Not Double.TryParse(t(i), v(i)) Then Exit For
                If i = n - 1 Then Return True
            Next
        End If
        DispContant("第" & k.ToString & "个参数有误", False)
        Return False
    End Function

    ''' <summary>Names of a comma list (a symbol gives its text; a matrix of the same name does not).</summary>
    Private Function NLinNames(ByVal s As String) As String()
        Return If(GetSymIndex(s) <> -1, getSymMatrix(s), s).Split(","c).Select(Function(t) t.Trim).Where(Function(t) t <> "").ToArray
    End Function

    ''' <summary>
    ''' The data of a fit: rows of the independent variables (x0, one column per variable) and the
    ''' observed values (y0, a column or a row). y0 = "" gives no observed values (minimising).
    ''' </summary>
    Private Function NLinData(ByVal y0 As String, ByVal x0 As String, ByVal nx As Integer, ByRef xs()() As Double, ByRef ys() As Double) As Boolean
        Dim mx As Matrix = Nothing, my As Matrix = Nothing
        If Not GetMatrixFromVar(x0, 5, mx) Then Return False
        Dim r As Integer = mx.K1.GetLength(0), c As Integer = mx.K1.Length \ r
        If c <> nx AndAlso r = nx Then ' variables given as rows
            Dim t(c - 1, r - 1) As Double
            For i = 0 To r - 1 : For j = 0 To c - 1 : t(j, i) = mx.K1(i, j) : Next : Next
            mx = New Matrix With {.K1 = t}
            Dim q = r : r = c : c = q
        End If
        If c <> nx Then DispContant("第3个参数的变量个数与第5个参数的列数不一致", False) : Return False
        ReDim xs(r - 1)
        For i = 0 To r - 1
            ReDim xs(i)(c - 1)
            For j = 0 To c - 1 : xs(i)(j) = mx.K1(i, j) : Next
        Next
        If y0 Is Nothing OrElse y0.Trim = "" Then ys = Nothing : Return True
        If Not GetMatrixFromVar(y0, 4, my) Then Return False
        ys = CopyArry2DTo1D(my.K1)
        If ys.Length <> r Then DispContant("第4、5个矩阵参数的行数不一致", False) : Return False
        Return True
    End Function

    ''' <summary>
    ''' Runs one search and shows the unknowns, the error (sum of squares, or the objective when
    ''' minimising) and, with showIter, the iterations used. method: "pso", "de" or "lm", with
    ''' "+lm" to polish a global search by Levenberg-Marquardt.
    ''' </summary>
    Private Sub NLinRun(ByVal fun As NLinFun_D, ByVal nv As Integer, ByVal nr As Integer, ByVal xs()() As Double, ByVal ys() As Double, ByVal isMin As Boolean,
                        ByVal method As String, ByVal a0() As Double, ByVal lo() As Double, ByVal hi() As Double, ByVal nbird As Integer, ByVal loops As Integer,
                        ByVal stopErr As Double, ByVal c1 As Double, ByVal c2 As Double, ByVal w As Double, ByVal vmax As Double, ByVal seed As Integer,
                        ByVal isInt As Boolean, ByVal lmFactor As Double, ByVal showIter As Boolean, Optional ByVal lam0 As Double = 0.001, Optional ByVal lmLoops As Integer = -1)
        If fun Is Nothing Then Exit Sub
        If xs Is Nothing Then xs = {New Double() {0}}
        Dim res(nr - 1) As Double
        Dim cost As Func(Of Double(), Double) =
            Function(a() As Double) As Double
                Dim s As Double = 0
                Try
                    For i As Integer = 0 To xs.Length - 1
                        fun(a, xs(i), res)
                        If isMin Then
                            s += res(0)
                        ElseIf ys IsNot Nothing Then
                            s += (res(0) - ys(i)) ^ 2
                        Else
                            For k As Integer = 0 To nr - 1 : s += res(k) * res(k) : Next
                        End If
                    Next
                Catch ex As Exception
                    Return Double.MaxValue
                End Try
                If Double.IsNaN(s) OrElse Double.IsInfinity(s) Then Return Double.MaxValue
                Return s
            End Function
        Dim rd As New Random(If(seed = 0, Environment.TickCount, seed))
        Dim best() As Double = CType(a0.Clone, Double())
        For i As Integer = 0 To nv - 1
            If lo(i) > hi(i) Then Dim t = lo(i) : lo(i) = hi(i) : hi(i) = t
            best(i) = Math.Min(hi(i), Math.Max(lo(i), best(i)))
            If isInt Then best(i) = Math.Round(best(i))
        Next
        Dim bestE As Double = cost(best), iter As Integer = 0
        nbird = Math.Max(nbird, 4)
        If method.StartsWith("pso") OrElse method.StartsWith("de") Then
            Dim px(nbird - 1)() As Double, pv(nbird - 1)() As Double, pb(nbird - 1)() As Double, pe(nbird - 1) As Double
            For b As Integer = 0 To nbird - 1
                ReDim px(b)(nv - 1) : ReDim pv(b)(nv - 1)
                For i As Integer = 0 To nv - 1
                    px(b)(i) = If(b = 0, best(i), lo(i) + rd.NextDouble * (hi(i) - lo(i)))
                    If isInt Then px(b)(i) = Math.Round(px(b)(i))
                Next
                pb(b) = CType(px(b).Clone, Double()) : pe(b) = cost(px(b))
                If pe(b) < bestE Then bestE = pe(b) : best = CType(px(b).Clone, Double())
            Next
            Do While iter < loops AndAlso Not (Not isMin AndAlso bestE <= stopErr)
                iter += 1
                For b As Integer = 0 To nbird - 1
                    Dim y() As Double = CType(pb(b).Clone, Double())
                    If method.StartsWith("pso") Then
                        Dim wi As Double = w * (1 - 0.6 * iter / loops)
                        For i As Integer = 0 To nv - 1
                            pv(b)(i) = wi * pv(b)(i) + c1 * rd.NextDouble * (pb(b)(i) - px(b)(i)) + c2 * rd.NextDouble * (best(i) - px(b)(i))
                            Dim vm As Double = If(vmax > 0, vmax, (hi(i) - lo(i)) / 2)
                            pv(b)(i) = Math.Max(-vm, Math.Min(vm, pv(b)(i)))
                            px(b)(i) = Math.Max(lo(i), Math.Min(hi(i), px(b)(i) + pv(b)(i)))
                            If isInt Then px(b)(i) = Math.Round(px(b)(i))
                        Next
                        y = px(b)
                    Else ' differential evolution, rand/1/bin; c1 is the weight F
                        Dim r1 = rd.Next(nbird), r2 = rd.Next(nbird), r3 = rd.Next(nbird), jr = rd.Next(nv)
                        For i As Integer = 0 To nv - 1
                            If i = jr OrElse rd.NextDouble < 0.9 Then
                                y(i) = Math.Max(lo(i), Math.Min(hi(i), pb(r1)(i) + c1 * (pb(r2)(i) - pb(r3)(i))))
                                If isInt Then y(i) = Math.Round(y(i))
                            End If
                        Next
                    End If
                    Dim e As Double = cost(y)
                    If e < pe(b) Then
                        pe(b) = e : pb(b) = CType(y.Clone, Double())
                        If e < bestE Then bestE = e : best = CType(y.Clone, Double())
                    End If
                Next
            Loop
        End If
        If method.EndsWith("lm") AndAlso Not isMin AndAlso Not isInt Then
            ' Levenberg-Marquardt on the residual vector with a forward-difference Jacobian.
            Dim rv As Func(Of Double(), Double()) =
                Function(a() As Double) As Double()
                    Dim out As New List(Of Double)
                    For i As Integer = 0 To xs.Length - 1
                        fun(a, xs(i), res)
                        If ys IsNot Nothing Then out.Add(res(0) - ys(i)) Else out.AddRange(res)
                    Next
                    Return out.ToArray
                End Function
            Dim lam As Double = lam0, fct As Double = Math.Max(1.5, lmFactor)
            Dim r0() As Double = rv(best)
            For it As Integer = 1 To If(lmLoops < 0, loops, lmLoops)
                iter += 1
                If bestE <= stopErr Then Exit For
                Dim m As Integer = r0.Length, jac(m - 1, nv - 1) As Double
                For i As Integer = 0 To nv - 1
                    Dim h As Double = 0.000001 * Math.Max(1, Math.Abs(best(i)))
                    Dim t() As Double = CType(best.Clone, Double()) : t(i) += h
                    Dim r1() As Double = rv(t)
                    For k As Integer = 0 To m - 1 : jac(k, i) = (r1(k) - r0(k)) / h : Next
                Next
                Dim A(nv - 1, nv - 1) As Double, g(nv - 1) As Double
                For i As Integer = 0 To nv - 1
                    For k As Integer = 0 To m - 1 : g(i) -= jac(k, i) * r0(k) : Next
                    For j As Integer = 0 To nv - 1
                        For k As Integer = 0 To m - 1 : A(i, j) += jac(k, i) * jac(k, j) : Next
                    Next
                Next
                Dim improved As Boolean = False
                For tries As Integer = 1 To 30
                    Dim B(nv - 1, nv - 1) As Double, d(nv - 1) As Double
                    For i As Integer = 0 To nv - 1
                        For j As Integer = 0 To nv - 1 : B(i, j) = A(i, j) : Next
                        B(i, i) += lam * Math.Max(A(i, i), 1.0E-12)
                        d(i) = g(i)
                    Next
                    If Not NLinSolveLinear(B, d) Then lam *= fct : Continue For
                    Dim t(nv - 1) As Double
                    For i As Integer = 0 To nv - 1 : t(i) = Math.Max(lo(i), Math.Min(hi(i), best(i) + d(i))) : Next
                    Dim e As Double = cost(t)
                    If e < bestE Then
                        improved = (bestE - e) > 1.0E-300
                        best = t : bestE = e : r0 = rv(best) : lam = Math.Max(lam / fct, 1.0E-15)
                        Exit For
                    End If
                    lam *= fct
                Next
                If Not improved Then Exit For
            Next
        End If
        ShowMatrix(best, 0)
        ShowMatrix(bestE, 1)
        If showIter Then ShowMatrix(CDbl(iter), 2)
    End Sub

    ''' <summary>Gaussian elimination with partial pivoting; d becomes the solution of B d = d.</summary>
    Private Shared Function NLinSolveLinear(ByVal B(,) As Double, ByRef d() As Double) As Boolean
        Dim n As Integer = d.Length
        For c As Integer = 0 To n - 1
            Dim p As Integer = c
            For r As Integer = c + 1 To n - 1
                If Math.Abs(B(r, c)) > Math.Abs(B(p, c)) Then p = r
            Next
            If Math.Abs(B(p, c)) < 1.0E-300 Then Return False
            For j As Integer = 0 To n - 1 : Dim t = B(c, j) : B(c, j) = B(p, j) : B(p, j) = t : Next
            Dim tt = d(c) : d(c) = d(p) : d(p) = tt
            For r As Integer = c + 1 To n - 1
                Dim f As Double = B(r, c) / B(c, c)
                For j As Integer = c To n - 1 : B(r, j) -= f * B(c, j) : Next
                d(r) -= f * d(c)
            Next
        Next
        For r As Integer = n - 1 To 0 Step -1
            For j As Integer = r + 1 To n - 1 : d(r) -= B(r, j) * d(j) : Next
            d(r) /= B(r, r)
        Next
        Return True
    End Function

    ''' <summary>
    ''' Fit (y0 given) or minimisation of Σf over the rows of x0 (y0 empty) of the parameters a.
    ''' Shared by the PSO/DE/integer/min fit commands; method chooses the search.
    ''' </summary>
    Private Sub NLinFitBy(ByVal f As String, ByVal a As String, ByVal x As String, ByVal y0 As String, ByVal x0 As String, ByVal a0 As String,
                          ByVal nbird As String, ByVal loopN As String, ByVal err As String, ByVal c1 As String, ByVal c2 As String, ByVal w As String,
                          ByVal seed As String, ByVal vmax As String, ByVal amax As String, ByVal amin As String, ByVal method As String, ByVal isInt As Boolean, ByVal showIter As Boolean)
        Dim an() As String = NLinNames(a), xn() As String = NLinNames(x)
        If an.Length = 0 Then DispContant("第2个参数有误", False) : Exit Sub
        Dim xs()() As Double = Nothing, ys() As Double = Nothing
        If Not NLinData(y0, x0, xn.Length, xs, ys) Then Exit Sub
        Dim av(), hi(), lo() As Double, nb, ln, er, cc1, cc2, ww, sd, vm As Double
        If Not NLinVec(amax, an.Length, 10000, 16, hi) OrElse Not NLinVec(amin, an.Length, -10000, 17, lo) OrElse
           Not NLinVec(a0, an.Length, 1, 6, av) OrElse Not NLinNum(nbird, 100, 7, nb) OrElse Not NLinNum(loopN, 3000, 8, ln) OrElse
           Not NLinNum(err, 1.0E-16, 9, er) OrElse Not NLinNum(c1, 2, 10, cc1) OrElse Not NLinNum(c2, 2, 11, cc2) OrElse
           Not NLinNum(w, 1, 12, ww) OrElse Not NLinNum(seed, 0, 13, sd) OrElse Not NLinNum(vmax, 0, 14, vm) Then Exit Sub
        If a0 Is Nothing OrElse a0.Trim = "" Then
            For i = 0 To av.Length - 1 : av(i) = (hi(i) + lo(i)) / 2 : Next
        End If
        Dim fun As NLinFun_D = NLinCompile({getSymMatrix(f)}, an, xn)
        NLinRun(fun, an.Length, 1, xs, ys, ys Is Nothing, method, av, lo, hi, CInt(Math.Abs(nb)), CInt(Math.Abs(ln)), Math.Abs(er), cc1, cc2, ww, Math.Abs(vm), CInt(sd), isInt, 2, showIter)
    End Sub

    ''' <summary>Solving (sum of squares of the equations) or minimising (one objective) in the unknowns x; method chooses the search.</summary>
    Private Sub NLinSolveBy(ByVal f As String, ByVal x As String, ByVal x0 As String, ByVal nbird As String, ByVal loopN As String, ByVal err As String,
                            ByVal c1 As String, ByVal c2 As String, ByVal w As String, ByVal seed As String, ByVal vmax As String, ByVal xmax As String, ByVal xmin As String,
                            ByVal method As String, ByVal isMin As Boolean, ByVal isInt As Boolean, ByVal showIter As Boolean, Optional ByVal lmFactor As Double = 2)
        Dim xn() As String = NLinNames(x)
        If xn.Length = 0 Then DispContant("第2个参数有误", False) : Exit Sub
        Dim eq() As String = IntergalArry(getSymMatrix(f))
        If eq.Length = 0 Then DispContant("第1个参数有误", False) : Exit Sub
        Dim av(), hi(), lo() As Double, nb, ln, er, cc1, cc2, ww, sd, vm As Double
        If Not NLinVec(xmax, xn.Length, 10000, 13, hi) OrElse Not NLinVec(xmin, xn.Length, -10000, 14, lo) OrElse
           Not NLinVec(x0, xn.Length, 1, 3, av) OrElse Not NLinNum(nbird, 100, 4, nb) OrElse Not NLinNum(loopN, 3000, 5, ln) OrElse
           Not NLinNum(err, 1.0E-16, 6, er) OrElse Not NLinNum(c1, 2, 7, cc1) OrElse Not NLinNum(c2, 2, 8, cc2) OrElse
           Not NLinNum(w, 1, 9, ww) OrElse Not NLinNum(seed, 0, 10, sd) OrElse Not NLinNum(vmax, 0, 11, vm) Then Exit Sub
        If isMin Then ReDim Preserve eq(0)
        Dim fun As NLinFun_D = NLinCompile(eq, xn, {})
        NLinRun(fun, xn.Length, eq.Length, Nothing, Nothing, isMin, method, av, lo, hi, CInt(Math.Abs(nb)), CInt(Math.Abs(ln)), Math.Abs(er), cc1, cc2, ww, Math.Abs(vm), CInt(sd), isInt, lmFactor, showIter)
    End Sub

    ' nlinfitpso3 (mode 0), nlinfit2 (1), nlinfit4 (2), nlinfitmin (4, y0 empty: minimise).
    Private Sub NLinFitPSO3(ByVal f As String, ByVal a As String, ByVal x As String, ByVal y0 As String, ByVal x0 As String, ByVal a0 As String,
                            ByVal nbird As String, ByVal loopN As String, ByVal err As String, ByVal c1 As String, ByVal c2 As String, ByVal w As String,
                            ByVal seed As String, ByVal vmax As String, ByVal vmin As String, ByVal amax As String, ByVal amin As String,
                            ByVal showIter As Boolean, ByVal mode As Integer, ByVal name As String)
        Dim method As String = If(mode = 1, "pso+lm", If(mode = 2, "de+lm", "pso"))
        If mode = 2 Then c1 = "0.5"
        NLinFitBy(f, a, x, y0, x0, a0, nbird, loopN, err, c1, c2, w, seed, NLinVRange(vmax, vmin), amax, amin, method, False, showIter)
    End Sub

    ''' <summary>The speed limit of the swarm: the larger magnitude of the two limits given.</summary>
    Private Function NLinVRange(ByVal vmax As String, ByVal vmin As String) As String
        Dim a, b As Double
        If Not GetDoubleFromVar(vmax, a) Then Return vmax
        If Not GetDoubleFromVar(vmin, b) Then Return vmin
        Return Math.Max(Math.Abs(a), Math.Abs(b)).ToString("R")
    End Function

    ' nlinsolvepso3 (mode 0), nlinsolveminga (2), nlinsolveminpso (3), nlinsolve2 (4).
    Private Sub NLinSolvePSO3(ByVal f As String, ByVal x As String, ByVal x0 As String, ByVal nbird As String, ByVal loopN As String, ByVal err As String,
                              ByVal c1 As String, ByVal c2 As String, ByVal w As String, ByVal seed As String, ByVal vmax As String, ByVal vmin As String,
                              ByVal xmax As String, ByVal xmin As String, ByVal mode As Integer, ByVal name As String)
        Dim method As String = If(mode = 4, "pso+lm", If(mode = 2, "de", "pso"))
        If mode = 2 Then c1 = "0.5"
        NLinSolveBy(f, x, x0, nbird, loopN, err, c1, c2, w, seed, NLinVRange(vmax, vmin), xmax, xmin, method, mode = 2 OrElse mode = 3, False, False)
    End Sub

    ' nlinfitde: F (weight of the difference) is the 10th argument.
    Private Sub NLinFitDE(ByVal f As String, ByVal a As String, ByVal x As String, ByVal y0 As String, ByVal x0 As String, ByVal a0 As String,
                          ByVal np As String, ByVal loopN As String, ByVal err As String, ByVal fw As String, ByVal amax As String, ByVal amin As String, ByVal name As String)
        NLinFitBy(f, a, x, y0, x0, a0, np, loopN, err, fw, "", "", "", "", amax, amin, "de", False, False)
    End Sub

    ' nlinfitint: parameters restricted to integers.
    Private Sub NLinFitInt(ByVal f As String, ByVal a As String, ByVal x As String, ByVal y0 As String, ByVal x0 As String, ByVal a0 As String,
                           ByVal nbird As String, ByVal loopN As String, ByVal err As String, ByVal amax As String, ByVal amin As String, ByVal seed As String,
                           ByVal showIter As Boolean, ByVal mode As Integer)
        NLinFitBy(f, a, x, y0, x0, a0, nbird, loopN, err, "", "", "", seed, "", amax, amin, "pso", True, showIter)
    End Sub

    ' nlinsolveint: unknowns restricted to integers.
    Private Sub NLinSolveInt(ByVal f As String, ByVal x As String, ByVal x0 As String, ByVal nbird As String, ByVal loopN As String, ByVal err As String,
                             ByVal xmax As String, ByVal xmin As String, ByVal seed As String, ByVal showIter As Boolean, ByVal mode As Integer)
        NLinSolveBy(f, x, x0, nbird, loopN, err, "", "", "", seed, "", xmax, xmin, "pso", False, True, showIter)
    End Sub

    ''' <summary>nlinfitlm(f,a,x,xy[,a0[,restarts[,loop[,err[,factor]]]]]): xy holds y in column 1 and the variables after it.</summary>
    Private Sub NLinFitLM(ByVal f As String, ByVal a As String, ByVal x As String, ByVal xy As String, ByVal a0 As String, ByVal restarts As String,
                          ByVal loopN As String, ByVal err As String, ByVal factor As String, ByVal name As String)
        Dim an() As String = NLinNames(a), xn() As String = NLinNames(x)
        Dim m As Matrix = Nothing
        If an.Length = 0 Then DispContant("第2个参数有误", False) : Exit Sub
        If Not GetMatrixFromVar(xy, 4, m) Then Exit Sub
        Dim r As Integer = m.K1.GetLength(0)
        If m.K1.Length <> r * (xn.Length + 1) Then DispContant("第3,4个变量维度不对应", False) : Exit Sub
        Dim xs(r - 1)() As Double, ys(r - 1) As Double
        For i = 0 To r - 1
            ys(i) = m.K1(i, 0) : ReDim xs(i)(xn.Length - 1)
            For j = 0 To xn.Length - 1 : xs(i)(j) = m.K1(i, j + 1) : Next
        Next
        Dim av(), hi(), lo() As Double, rs, ln, er, fc As Double
        If Not NLinVec(a0, an.Length, 1, 5, av) OrElse Not NLinNum(restarts, 0, 6, rs) OrElse Not NLinNum(loopN, 5000, 7, ln) OrElse
           Not NLinNum(err, 1.0E-12, 8, er) OrElse Not NLinNum(factor, 2.5, 9, fc) Then Exit Sub
        NLinVec("", an.Length, 1.0E+300, 0, hi) : NLinVec("", an.Length, -1.0E+300, 0, lo)
        Dim fun As NLinFun_D = NLinCompile({getSymMatrix(f)}, an, xn)
        ' restarts > 0 first spreads that many random starts around a0 (a swarm without moves).
        NLinRun(fun, an.Length, 1, xs, ys, False, If(rs >= 1, "pso+lm", "lm"), av, lo, hi, CInt(rs), If(rs >= 1, 1, 0), Math.Abs(er), 0, 0, 0, 0, 0, False, fc, False, 0.001, CInt(Math.Abs(ln)))
    End Sub

    ''' <summary>
    ''' nlinsolvelm/lm2/dt4/rosenbrock/bfs/bsm(f,x[,x0[,d0[,err[,loop[,factor]]]]]): Levenberg-
    ''' Marquardt on the equations; d0 sets the starting damping 10^d0 relative to the normal
    ''' matrix (large for bfs/bsm, steepest-descent-like; mode ≤ 0 small), factor its growth.
    ''' </summary>
    Private Sub NonlinArryLM(ByVal f As String, ByVal x As String, ByVal x0 As String, ByVal d0 As String, ByVal err As String, ByVal loopN As String,
                             ByVal factor As String, ByVal name As String, ByVal mode As Integer)
        Dim xn() As String = NLinNames(x)
        If xn.Length = 0 Then DispContant("第2个参数有误", False) : Exit Sub
        Dim eq() As String = IntergalArry(getSymMatrix(f))
        If eq.Length = 0 Then DispContant("第1个参数有误", False) : Exit Sub
        Dim av(), hi(), lo() As Double, dd, er, ln, fc As Double
        If Not NLinVec(x0, xn.Length, 1, 3, av) OrElse Not NLinNum(d0, 0, 4, dd) OrElse Not NLinNum(err, 1.0E-08, 5, er) OrElse
           Not NLinNum(loopN, 3000, 6, ln) OrElse Not NLinNum(factor, 2, 7, fc) Then Exit Sub
        NLinVec("", xn.Length, 1.0E+300, 0, hi) : NLinVec("", xn.Length, -1.0E+300, 0, lo)
        Dim fun As NLinFun_D = NLinCompile(eq, xn, {})
        NLinRun(fun, xn.Length, eq.Length, Nothing, Nothing, False, "lm", av, lo, hi, 0, CInt(Math.Abs(ln)), Math.Abs(er) ^ 2, 0, 0, 0, 0, 0, False, fc, False, 0.001 * 10 ^ Math.Max(-6, Math.Min(dd, 6)))
    End Sub

    ''' <summary>nlinsolvepluralga/pso(f,x[,x0[,nbird[,loop[,err[,max[,min]]]]]]): complex unknowns (real and imaginary parts searched), i the imaginary unit.</summary>
    Private Sub NLinSolvePlural(ByVal arry() As String, ByVal mode As Integer)
        ReDim Preserve arry(7)
        Dim xn() As String = NLinNames(arry(1))
        If xn.Length = 0 Then DispContant("第2个参数有误", False) : Exit Sub
        Dim eq() As String = IntergalArry(getSymMatrix(arry(0)))
        Dim n As Integer = xn.Length * 2
        Dim av(), hi(), lo() As Double, nb, ln, er As Double
        If Not NLinVec(arry(2), n, 1, 3, av) OrElse Not NLinNum(arry(3), 100, 4, nb) OrElse Not NLinNum(arry(4), 3000, 5, ln) OrElse
           Not NLinNum(arry(5), 1.0E-16, 6, er) OrElse Not NLinVec(arry(6), n, 100, 7, hi) OrElse Not NLinVec(arry(7), n, -100, 8, lo) Then Exit Sub
        Dim fun As NLinFun_D = NLinCompile(eq, xn, {}, True)
        NLinRun(fun, n, eq.Length * 2, Nothing, Nothing, False, If(mode = 0, "de+lm", "pso+lm"), av, lo, hi, CInt(nb), CInt(ln), er, If(mode = 0, 0.5, 2), 2, 1, 0, 0, False, 2, False)
    End Sub

    ''' <summary>
    ''' nlinsolve (type 1: equations f23 in x2) and nlinprog (type 2: minimise f24 under the
    ''' conditions f23, each "g&lt;=h" (or "g&lt;h"), "g&gt;=h" (or "g&gt;h") or "g=h", by a penalty), starting at x4 within
    ''' [x6, x5]; x3 is the number of birds. low (22) is a floor below which the objective counts as reached.
    ''' </summary>
    Private Sub nlinOpt(ByVal p1 As String, ByVal x As String, ByVal nbird As String, ByVal x0 As String, ByVal xmax As String, ByVal xmin As String,
                        ByVal p7 As String, ByVal p8 As String, ByVal p9 As String, ByVal p10 As String, ByVal p11 As String, ByVal p12 As String,
                        ByVal p13 As String, ByVal p14 As String, ByVal p15 As String, ByVal p16 As String, ByVal p17 As String, ByVal p18 As String,
                        ByVal p19 As String, ByVal p20 As String, ByVal p21 As String, ByVal low As String, ByVal cond As String, ByVal minf As String, ByVal type As Integer)
        If type = 1 Then
            NLinSolveBy(cond, x, x0, nbird, "", "", "", "", "", "", "", xmax, xmin, "pso+lm", False, False, False)
            Exit Sub
        End If
        Dim c() As String = Regex.Split(getSymMatrix(cond), ",(?![^(]*\))").Where(Function(t) t.Trim <> "").ToArray
        Dim fl As Double
        If Not NLinNum(low, -1.0E+200, 22, fl) Then Exit Sub
        Dim pen As New Text.StringBuilder("(" & getSymMatrix(minf) & ")")
        For Each s As String In c
            Dim m As Match = Regex.Match(s, "^(.*?)(<=|>=|=|<|>)(.*)$")
            If Not m.Success Then DispContant("约束条件有误:" & s, False) : Exit Sub
            Dim g As String = "((" & m.Groups(1).Value & ")-(" & m.Groups(3).Value & "))"
            Select Case m.Groups(2).Value
                Case "<=", "<" : pen.Append("+1e9*Math.Max(0," & g & ")^2")
                Case ">=", ">" : pen.Append("+1e9*Math.Max(0,-" & g & ")^2")
                Case Else : pen.Append("+1e9*" & g & "^2")
            End Select
        Next
        Dim target As String = ("Math.Max(" & fl.ToString("R") & "," & pen.ToString & ")").ToLower
        NLinSolveBy(target, x, x0, nbird, "", "", "", "", "", "", "", xmax, xmin, "pso", True, False, False)
    End Sub

    ''' <summary>nlinfitautomatch(x,y[,n]): fits the usual one-variable models to (x,y) and shows the n best with their sums of squares.</summary>
    Private Sub NLinFitAutoMatch(ByVal x As String, ByVal y As String, ByVal n As String, ByRef e As KeyEventArgs)
        Dim mx As Matrix = Nothing, my As Matrix = Nothing, nn As Double
        If Not GetMatrixFromVar(x, 1, mx) OrElse Not GetMatrixFromVar(y, 2, my) OrElse Not ArgDouble(n, 3, nn) Then Exit Sub
        Dim xv() As Double = CopyArry2DTo1D(mx.K1), yv() As Double = CopyArry2DTo1D(my.K1)
        If xv.Length <> yv.Length Then DispContant("第1、2个参数维数不一致", False) : Exit Sub
        Dim models() As String = {"a+b*x", "a+b*x+c*x^2", "a*Math.Exp(b*x)", "a*x^b", "a+b*Math.Log(x)", "a+b/x", "a/(1+b*Math.Exp(-c*x))", "a*Math.Sin(b*x+c)", "a+b*x+c*x^2+d*x^3"}
        Dim rows As New List(Of KeyValuePair(Of Double, String))
        For Each md As String In models
            Dim pn() As String = {"a", "b", "c", "d"}.Where(Function(p) Regex.IsMatch(md, "\b" & p & "\b")).ToArray
            Dim fun As NLinFun_D = NLinCompile({md}, pn, {"x"})
            If fun Is Nothing Then Continue For
            Dim res(0) As Double, best(pn.Length - 1) As Double, bestE As Double = Double.MaxValue
            ' a short LM from several starts; the result stays when it is finite
            For st As Integer = 0 To 4
                Dim a(pn.Length - 1) As Double
                For i = 0 To a.Length - 1 : a(i) = If(st = 0, 1, (st - 2.5) * 0.7 + i * 0.3) : Next
                Dim bestA() As Double = NLinQuickLM(fun, a, xv, yv)
                Dim s As Double = NLinSSE(fun, bestA, xv, yv)
                If s < bestE Then bestE = s : best = bestA
            Next
            If bestE < Double.MaxValue Then
                Dim t As String = md.Replace("Math.", "")
                For i = 0 To pn.Length - 1 : t = Regex.Replace(t, "\b" & pn(i) & "\b", "(" & best(i).ToString("G10") & ")") : Next
                rows.Add(New KeyValuePair(Of Double, String)(bestE, t))
            End If
        Next
        Dim out As List(Of String) = rows.OrderBy(Function(k) k.Key).Take(CInt(Math.Max(1, nn))).Select(Function(k) k.Value & "    SSE=" & k.Key.ToString("G6")).ToList
        ShowSym(out, 0)
    End Sub

    Private Shared Function NLinSSE(ByVal fun As NLinFun_D, ByVal a() As Double, ByVal xv() As Double, ByVal yv() As Double) As Double
        Dim s As Double = 0, r(0) As Double
        Try
            For i = 0 To xv.Length - 1
                fun(a, {xv(i)}, r) : s += (r(0) - yv(i)) ^ 2
            Next
        Catch ex As Exception
            Return Double.MaxValue
        End Try
        Return If(Double.IsNaN(s) OrElse Double.IsInfinity(s), Double.MaxValue, s)
    End Function

    Private Shared Function NLinQuickLM(ByVal fun As NLinFun_D, ByVal a() As Double, ByVal xv() As Double, ByVal yv() As Double) As Double()
        Dim lam As Double = 0.001, e0 As Double = NLinSSE(fun, a, xv, yv), n As Integer = a.Length, r(0) As Double
        For it As Integer = 1 To 200
            Dim A2(n - 1, n - 1) As Double, g(n - 1) As Double
            Try
                For k = 0 To xv.Length - 1
                    fun(a, {xv(k)}, r)
                    Dim r0 As Double = r(0) - yv(k), jv(n - 1) As Double
                    For i = 0 To n - 1
                        Dim t() As Double = CType(a.Clone, Double()), h As Double = 0.000001 * Math.Max(1, Math.Abs(a(i)))
                        t(i) += h : fun(t, {xv(k)}, r) : jv(i) = (r(0) - yv(k) - r0) / h
                    Next
                    For i = 0 To n - 1
                        g(i) -= jv(i) * r0
                        For j = 0 To n - 1 : A2(i, j) += jv(i) * jv(j) : Next
                    Next
                Next
            Catch ex As Exception
                Exit For
            End Try
            Dim ok As Boolean = False
            For tries = 1 To 20
                Dim B(n - 1, n - 1) As Double, d() As Double = CType(g.Clone, Double())
                For i = 0 To n - 1
                    For j = 0 To n - 1 : B(i, j) = A2(i, j) : Next
                    B(i, i) += lam * Math.Max(A2(i, i), 1.0E-12)
                Next
                If NLinSolveLinear(B, d) Then
                    Dim t(n - 1) As Double
                    For i = 0 To n - 1 : t(i) = a(i) + d(i) : Next
                    Dim e1 As Double = NLinSSE(fun, t, xv, yv)
                    If e1 < e0 Then ok = e0 - e1 > 1.0E-15 * e0 : a = t : e0 = e1 : lam /= 3 : Exit For
                End If
                lam *= 3
            Next
            If Not ok Then Exit For
        Next
        Return a
    End Function

    ''' <summary>nlinoptimization(code[,var]): opens the optimisation window with the code (a symbol or text) in its editor.</summary>
    Private Sub nlinOptimization(ByVal code As String, ByVal v As String, ByRef e As KeyEventArgs)
        Dim tt As New FormOptFun
        tt.vSelectIndex = 0
        tt.vMain = Me
        tt.Show()
        Dim c As String = getSymMatrix(code)
        Dim box As RichTextBox = tt.Controls.OfType(Of Control).SelectMany(Function(k) NLinAllControls(k)).OfType(Of RichTextBox).FirstOrDefault
        If box IsNot Nothing Then box.Text = c
        If e IsNot Nothing Then e.SuppressKeyPress = True
    End Sub

    Private Shared Function NLinAllControls(ByVal c As Control) As IEnumerable(Of Control)
        Return {c}.Concat(c.Controls.OfType(Of Control).SelectMany(Function(k) NLinAllControls(k)))
    End Function

    ''' <summary>normalconfidenceinterval(x,level[,sigma]): mean ± z·σ/√n; mode 1 takes σ from the sample.</summary>
    Private Sub ConfidenceInterval(ByVal x As String, ByVal sigma As String, ByVal level As String, ByVal name As String, ByVal mode As Integer)
        Dim m As Matrix = Nothing, p, s As Double
        If Not GetMatrixFromVar(x, 1, m) OrElse Not ArgDouble(level, 2, p) Then Exit Sub
        If mode = 2 AndAlso Not ArgDouble(sigma, 3, s) Then Exit Sub
        If p <= 0 OrElse p >= 1 Then DispContant("第2个参数必须在(0,1)之间", False) : Exit Sub
        Dim v() As Double = CopyArry2DTo1D(m.K1)
        If mode = 1 Then
            If v.Length < 2 Then DispContant("第1个参数至少需要2个数据", False) : Exit Sub
            s = Math.Sqrt(v.Sum(Function(t) (t - v.Average) ^ 2) / (v.Length - 1))
        End If
        Dim h As Double = Math.Sqrt(2) * math_invErf(p) * s / Math.Sqrt(v.Length)
        ShowMatrix(New Double() {v.Average - h, v.Average + h}, 0)
    End Sub

    ''' <summary>normalconfidenceinterval2(x,y,level[,s1,s2]): interval of mean(x) − mean(y).</summary>
    Private Sub DoubleConfidenceInterval(ByVal x As String, ByVal y As String, ByVal s1 As String, ByVal s2 As String, ByVal level As String, ByVal name As String, ByVal mode As Integer)
        Dim mx As Matrix = Nothing, my As Matrix = Nothing, p, a, b As Double
        If Not GetMatrixFromVar(x, 1, mx) OrElse Not GetMatrixFromVar(y, 2, my) OrElse Not ArgDouble(level, 3, p) Then Exit Sub
        If mode = 2 AndAlso (Not ArgDouble(s1, 4, a) OrElse Not ArgDouble(s2, 5, b)) Then Exit Sub
        If p <= 0 OrElse p >= 1 Then DispContant("第3个参数必须在(0,1)之间", False) : Exit Sub
        Dim u() As Double = CopyArry2DTo1D(mx.K1), w() As Double = CopyArry2DTo1D(my.K1)
        If mode = 1 Then
            If u.Length < 2 OrElse w.Length < 2 Then DispContant("每组至少需要2个数据", False) : Exit Sub
            a = Math.Sqrt(u.Sum(Function(t) (t - u.Average) ^ 2) / (u.Length - 1))
            b = Math.Sqrt(w.Sum(Function(t) (t - w.Average) ^ 2) / (w.Length - 1))
        End If
        Dim d As Double = u.Average - w.Average
        Dim h As Double = Math.Sqrt(2) * math_invErf(p) * Math.Sqrt(a * a / u.Length + b * b / w.Length)
        ShowMatrix(New Double() {d - h, d + h}, 0)
    End Sub

    ''' <summary>normalcpdata(x): the normal QQ data of x: the sorted data, their empirical and their normal probabilities.</summary>
    Private Sub normQQData(ByVal x As String)
        Dim m As Matrix = Nothing
        If Not GetMatrixFromVar(x, 1, m) Then Exit Sub
        Dim v() As Double = CopyArry2DTo1D(m.K1), n As Integer = v.Length
        If n < 2 Then DispContant("第1个参数至少需要2个数据", False) : Exit Sub
        Dim xs(n - 1), rp(n - 1), pp(n - 1) As Double
        If data_normQQData(v(0), n, xs(0), rp(0), pp(0)) = 0 Then DispContant("计算出错", False) : Exit Sub
        ShowMatrix(xs, 0) : ShowMatrix(rp, 1) : ShowMatrix(pp, 2)
    End Sub

    ''' <summary>
    ''' numbergame(nums,target[,max[,eps]]): the ways to reach target from the numbers with + − × ÷
    ''' (mode 1, 2 adds ^), using all numbers (positive modes) or any part of them (negative modes);
    ''' at most max answers, values within eps count as equal.
    ''' </summary>
    Private Sub FillNumberGame(ByVal nums As String, ByVal target As String, ByVal maxN As String, ByVal eps As String, ByVal name As String, ByVal mode As Integer)
        Dim m As Matrix = Nothing, t, mx, ep As Double
        If Not GetMatrixFromVar(nums, 1, m) OrElse Not ArgDouble(target, 2, t) OrElse Not ArgDouble(maxN, 3, mx) OrElse Not ArgDouble(eps, 4, ep) Then Exit Sub
        Dim v() As Double = CopyArry2DTo1D(m.K1)
        If v.Length > 7 Then DispContant("第1个参数最多7个数字", False) : Exit Sub
        Dim found As New List(Of String)
        Dim usePow As Boolean = Math.Abs(mode) = 2, usePart As Boolean = mode < 0
        Dim go As Action(Of List(Of Double), List(Of String)) = Nothing
        go = Sub(vals As List(Of Double), ex As List(Of String))
                 If found.Count >= mx Then Return
                 For k = 0 To vals.Count - 1
                     If (vals.Count = 1 OrElse usePart) AndAlso Math.Abs(vals(k) - t) <= ep AndAlso Not found.Contains(ex(k)) Then found.Add(ex(k))
                 Next
                 For i = 0 To vals.Count - 1
                     For j = 0 To vals.Count - 1
                         If i = j Then Continue For
                         Dim a = vals(i), b = vals(j)
                         Dim cand As New List(Of KeyValuePair(Of Double, String))
                         If i < j Then cand.Add(New KeyValuePair(Of Double, String)(a + b, "(" & ex(i) & "+" & ex(j) & ")"))
                         If i < j Then cand.Add(New KeyValuePair(Of Double, String)(a * b, "(" & ex(i) & "*" & ex(j) & ")"))
                         cand.Add(New KeyValuePair(Of Double, String)(a - b, "(" & ex(i) & "-" & ex(j) & ")"))
                         If b <> 0 Then cand.Add(New KeyValuePair(Of Double, String)(a / b, "(" & ex(i) & "/" & ex(j) & ")"))
                         If usePow Then cand.Add(New KeyValuePair(Of Double, String)(a ^ b, "(" & ex(i) & "^" & ex(j) & ")"))
                         For Each c In cand
                             If Double.IsNaN(c.Key) OrElse Double.IsInfinity(c.Key) Then Continue For
                             Dim nv As New List(Of Double), ne As New List(Of String)
                             For k = 0 To vals.Count - 1
                                 If k <> i AndAlso k <> j Then nv.Add(vals(k)) : ne.Add(ex(k))
                             Next
                             nv.Add(c.Key) : ne.Add(c.Value)
                             go(nv, ne)
                         Next
                     Next
                 Next
             End Sub
        go(v.ToList, v.Select(Function(d) d.ToString).ToList)
        If found.Count = 0 Then DispContant("无解", False) Else ShowSym(found, 0)
    End Sub

    ''' <summary>netreadtrainimage(file[,reverse[,row]]): images and labels listed in file ("path:label,..." lines).</summary>
    Private Sub NetReadTrainImage(ByVal f As String, ByVal reverse As String, ByVal row As String)
        Dim rv As Boolean = False, rw As Boolean = True
        If reverse <> "" AndAlso Not GetBooleanFormVar(reverse, rv) Then DispContant("第2个参数有误", False) : Exit Sub
        If row <> "" AndAlso Not GetBooleanFormVar(row, rw) Then DispContant("第3个参数有误", False) : Exit Sub
        Dim img As List(Of Double()) = Nothing, label As List(Of Double()) = Nothing
        Dim fn As String = ArgText(f)
        Dim ms As String = ModuleFun.NetReadTrainImage(fn, rv, rw, img, label)
        If ms <> "" Then DispContant(ms, False) : Exit Sub
        If img.Count = 0 Then DispContant("文件中没有数据", False) : Exit Sub
        ShowObject(NetListToData2d(img), 0)
        ShowObject(NetListToData2d(label), 1)
    End Sub

    Private Shared Function NetListToData2d(ByVal l As List(Of Double())) As ClassData2d
        Dim d As New ClassData2d(l.Count, l(0).Length)
        For i = 0 To l.Count - 1 : d.SetRowData(l(i), i) : Next
        Return d
    End Function

    ''' <summary>netreadimage(file,channel,isGray[,mul[,start[,step[,size[,count]]]]]): bytes of a file read in blocks.</summary>
    Private Sub NetReadImage(ByVal arry() As String)
        ReDim Preserve arry(7)
        Dim ch, mul, st, sp, sz, cnt As Double, gray As Boolean
        If Not ArgDouble(arry(1), 2, ch) Then Exit Sub
        If Not GetBooleanFormVar(arry(2), gray) Then DispContant("第3个参数有误", False) : Exit Sub
        If Not NLinNum(arry(3), 1, 4, mul) OrElse Not NLinNum(arry(4), 0, 5, st) OrElse Not NLinNum(arry(5), 0, 6, sp) OrElse
           Not NLinNum(arry(6), 1024, 7, sz) OrElse Not NLinNum(arry(7), 1, 8, cnt) Then Exit Sub
        Dim fn As String = ArgText(arry(0))
        Dim d As ClassData2d = ModuleFun.NetReadImage(fn, CInt(ch), gray, mul, CInt(st), CInt(sp), CInt(sz), CInt(cnt))
        If d Is Nothing Then DispContant("读取数据失败, 请检查文件和参数", False) : Exit Sub
        ShowObject(d, 0)
    End Sub

    ''' <summary>netreaddata(file[,separator[,skip]]): a text table of numbers as network data (one row per line).</summary>
    Private Sub NetReadData(ByVal f As String, ByVal sep As String, ByVal skip As String)
        Dim fn As String = ArgText(f), sk As Double
        If Not IO.File.Exists(fn) Then DispContant("文件不存在:" & fn, False) : Exit Sub
        If Not NLinNum(skip, 0, 3, sk) Then Exit Sub
        Dim sp() As Char = If(sep = "", New Char() {","c, " "c, ControlChars.Tab, ";"c}, ArgText(sep).ToCharArray)
        Dim rows As New List(Of Double())
        For Each ln As String In IO.File.ReadAllLines(fn).Skip(CInt(sk))
            Dim t() As String = ln.Split(sp, StringSplitOptions.RemoveEmptyEntries)
            If t.Length = 0 Then Continue For
            Dim r(t.Length - 1) As Double
            For i = 0 To t.Length - 1
                If Not Double.TryParse(t(i), r(i)) Then DispContant("第" & (rows.Count + 1 + sk).ToString & "行数据有误", False) : Exit Sub
            Next
            If rows.Count > 0 AndAlso r.Length <> rows(0).Length Then DispContant("第" & (rows.Count + 1 + sk).ToString & "行数据个数和其它行不一致", False) : Exit Sub
            rows.Add(r)
        Next
        If rows.Count = 0 Then DispContant("文件中没有数据", False) : Exit Sub
        ShowObject(NetListToData2d(rows), 0)
    End Sub

    ''' <summary>
    ''' netcreateimagedata(folder[,labels[,file]]): writes the list file that netreadtrainimage
    ''' reads: one "image:label" line per image of the folder; labels is a matrix with one row per
    ''' image (default: the image's index); file defaults to folder\imag_data.txt.
    ''' </summary>
    Private Sub NetCreateImageData(ByVal folder As String, ByVal labels As String, ByVal file As String)
        Dim d As String = ArgText(folder)
        If Not IO.Directory.Exists(d) Then DispContant("文件夹不存在:" & d, False) : Exit Sub
        Dim imgs() As String = IO.Directory.GetFiles(d).Where(Function(s) Regex.IsMatch(s, "\.(png|jpg|jpeg|bmp|gif|tif|tiff)$", RegexOptions.IgnoreCase)).OrderBy(Function(s) s).ToArray
        If imgs.Length = 0 Then DispContant("文件夹中没有图片", False) : Exit Sub
        Dim lab As Matrix = Nothing
        If labels <> "" Then
            If Not GetMatrixFromVar(labels, 2, lab) Then Exit Sub
            If lab.K1.GetLength(0) <> imgs.Length Then DispContant("第2个参数的行数与图片个数不一致", False) : Exit Sub
        End If
        Dim outF As String = If(file = "", IO.Path.Combine(d, "imag_data.txt"), ArgText(file))
        Dim sb As New Text.StringBuilder
        For i = 0 To imgs.Length - 1
            Dim l As String = i.ToString
            If lab IsNot Nothing Then
                Dim c As Integer = lab.K1.Length \ lab.K1.GetLength(0)
                l = String.Join(",", Enumerable.Range(0, c).Select(Function(j) lab.K1(i, j).ToString))
            End If
            sb.AppendLine(imgs(i) & ":" & l)
        Next
        IO.File.WriteAllText(outF, sb.ToString)
        DispContant("已生成:" & outF, False)
    End Sub

End Class
