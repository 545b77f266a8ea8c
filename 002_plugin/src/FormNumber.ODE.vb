Imports System.Text.RegularExpressions
Partial Public Class FormNumber
    Inherits Form

    ' The initial-value ODE solvers of Case_o (FormNumber.CaseO.vb): odesolverk4, odesolveeuler,
    ' odesolveadams, odesolverk36, odesolverk23, odesolvehamming and odesolverk24.
    ' Arguments (as SolveODE45 in FormNumber.HypergeoIntegrals.vb, without the name arguments):
    '   f   the right sides y' = f(x, y): a symbol vector with one expression per equation, or
    '       one text with the expressions separated by ";". Variables x and y1..yn (y for y1).
    '   x0  the start point; y0 the start values (n numbers);
    '   x   the points where y is wanted (a number or a matrix, read row by row);
    '   h   the first step (0: one step per output interval);
    '   eps the tolerance: the step is halved until two results differ by less than eps;
    '   loopN the most halvings per interval.
    ' The result (Names(0)) has one row per x point and one column per equation.
    ' Methods: 1 RK4, 2 improved Euler, 3 Adams-Bashforth-Moulton (4th order), 4 RK of order 5 in
    ' six stages (Cash-Karp), 5 RK of order 3 (Bogacki-Shampine), 6 Hamming predictor-corrector,
    ' 7 RK-Gill of order 4.

    ''' <summary>Compiles the right sides into y' = f(x, y); Nothing (with the error shown) when they don't compile.</summary>
    Private Function ODECompile(ByVal f As String, ByRef n As Integer) As ModuleFun2.ODEFunPtr2
        Dim fs As List(Of String)
        If GetSymIndex(f) <> -1 Then
            fs = SymItems(f)
        Else
            fs = f.Split(";"c).Where(Function(s) s.Trim <> "").ToList
        End If
        n = fs.Count
        If n = 0 Then DispContant("第1个参数有误", False) : Return Nothing
        Dim code As New Text.StringBuilder
        code.AppendLine("Public Sub sk_ode_fun(ByVal x As Double, ByRef y() As Double, ByRef dy() As Double)")
        For k As Integer = 0 To n - 1
            Dim s As String = fs(k).ToLower
            s = Regex.Replace(s, "\by(\d+)\b", Function(m) "y(" & (CInt(m.Groups(1).Value) - 1).ToString & ")")
            s = Regex.Replace(s, "\by\b(?!\s*\()", "y(0)")
            code.AppendLine("dy(" & k.ToString & ") = " & s)
        Next
        code.AppendLine("End Sub")
        Dim asm As Reflection.Assembly = Nothing
        Dim err As String = ModuleFun.RunVBCode(code.ToString, asm, "")
        If err <> "" Then DispContant("表达式有误:" & err, False) : Return Nothing
        Dim mi As Reflection.MethodInfo = asm.GetType("RunC.Test").GetMethod("sk_ode_fun")
        Return CType([Delegate].CreateDelegate(GetType(ModuleFun2.ODEFunPtr2), mi), ModuleFun2.ODEFunPtr2)
    End Function

    ''' <summary>Butcher tableaux of the one-step methods (a by rows, then b, then c).</summary>
    Private Shared Function ODETableau(ByVal method As Integer, ByRef a()() As Double, ByRef b() As Double, ByRef c() As Double) As Boolean
        Select Case method
            Case 2 ' improved Euler (Heun)
                a = {New Double() {}, New Double() {1}} : b = {0.5, 0.5} : c = {0, 1}
            Case 4 ' Cash-Karp, order 5
                a = {New Double() {}, New Double() {1 / 5}, New Double() {3 / 40, 9 / 40}, New Double() {3 / 10, -9 / 10, 6 / 5},
                     New Double() {-11 / 54, 5 / 2, -70 / 27, 35 / 27},
                     New Double() {1631 / 55296, 175 / 512, 575 / 13824, 44275 / 110592, 253 / 4096}}
                b = {37 / 378, 0, 250 / 621, 125 / 594, 0, 512 / 1771} : c = {0, 1 / 5, 3 / 10, 3 / 5, 1, 7 / 8}
            Case 5 ' Bogacki-Shampine, order 3
                a = {New Double() {}, New Double() {1 / 2}, New Double() {0, 3 / 4}} : b = {2 / 9, 1 / 3, 4 / 9} : c = {0, 1 / 2, 3 / 4}
            Case 7 ' Runge-Kutta-Gill, order 4
                Dim r As Double = Math.Sqrt(2)
                a = {New Double() {}, New Double() {1 / 2}, New Double() {(r - 1) / 2, (2 - r) / 2}, New Double() {0, -r / 2, 1 + r / 2}}
                b = {1 / 6, (2 - r) / 6, (2 + r) / 6, 1 / 6} : c = {0, 1 / 2, 1 / 2, 1}
            Case Else ' 1, and the starter of the multistep methods: classic RK4
                a = {New Double() {}, New Double() {1 / 2}, New Double() {0, 1 / 2}, New Double() {0, 0, 1}}
                b = {1 / 6, 1 / 3, 1 / 3, 1 / 6} : c = {0, 1 / 2, 1 / 2, 1}
        End Select
        Return True
    End Function

    Private Shared Sub ODEStep(ByVal f As ModuleFun2.ODEFunPtr2, ByVal method As Integer, ByVal x As Double, ByRef y() As Double, ByVal h As Double)
        Dim a()() As Double = Nothing, b() As Double = Nothing, c() As Double = Nothing
        ODETableau(method, a, b, c)
        Dim n As Integer = y.Length, s As Integer = b.Length
        Dim k(s - 1)() As Double
        Dim yt(n - 1) As Double
        For i As Integer = 0 To s - 1
            For j As Integer = 0 To n - 1
                yt(j) = y(j)
                For l As Integer = 0 To i - 1
                    yt(j) += h * a(i)(l) * k(l)(j)
                Next
            Next
            k(i) = New Double(n - 1) {}
            f(x + c(i) * h, yt, k(i))
        Next
        For j As Integer = 0 To n - 1
            For i As Integer = 0 To s - 1
                y(j) += h * b(i) * k(i)(j)
            Next
        Next
    End Sub

    ''' <summary>Integrates from x0 to x1 in m equal steps with the chosen method.</summary>
    Private Shared Function ODEInterval(ByVal f As ModuleFun2.ODEFunPtr2, ByVal method As Integer, ByVal x0 As Double, ByVal y0() As Double, ByVal x1 As Double, ByVal m As Integer) As Double()
        Dim n As Integer = y0.Length, h As Double = (x1 - x0) / m
        Dim y() As Double = CType(y0.Clone, Double())
        If method <> 3 AndAlso method <> 6 OrElse m < 4 Then
            For i As Integer = 0 To m - 1
                ODEStep(f, If(method = 3 OrElse method = 6, 1, method), x0 + i * h, y, h)
            Next
            Return y
        End If
        ' Multistep: three RK4 steps give the history, then predictor and corrector.
        Dim ys As New List(Of Double()) From {CType(y.Clone, Double())}
        Dim fs As New List(Of Double())
        For i As Integer = 0 To 3
            Dim d(n - 1) As Double
            f(x0 + i * h, ys(i), d) : fs.Add(d)
            If i < 3 Then ODEStep(f, 1, x0 + i * h, y, h) : ys.Add(CType(y.Clone, Double()))
        Next
        Dim pPrev(n - 1) As Double, cPrev(n - 1) As Double, first As Boolean = True
        For i As Integer = 3 To m - 1
            Dim yp(n - 1) As Double, yc(n - 1) As Double, fp(n - 1) As Double
            Dim xi As Double = x0 + (i + 1) * h
            If method = 3 Then
                For j As Integer = 0 To n - 1
                    yp(j) = ys(i)(j) + h / 24 * (55 * fs(i)(j) - 59 * fs(i - 1)(j) + 37 * fs(i - 2)(j) - 9 * fs(i - 3)(j))
                Next
                f(xi, yp, fp)
                For j As Integer = 0 To n - 1
                    yc(j) = ys(i)(j) + h / 24 * (9 * fp(j) + 19 * fs(i)(j) - 5 * fs(i - 1)(j) + fs(i - 2)(j))
                Next
            Else
                ' Hamming: Milne predictor, modifier, Hamming corrector and final correction.
                Dim pm(n - 1) As Double
                For j As Integer = 0 To n - 1
                    yp(j) = ys(i - 3)(j) + 4 * h / 3 * (2 * fs(i)(j) - fs(i - 1)(j) + 2 * fs(i - 2)(j))
                    pm(j) = If(first, yp(j), yp(j) - 112 / 121 * (pPrev(j) - cPrev(j)))
                Next
                f(xi, pm, fp)
                For j As Integer = 0 To n - 1
                    yc(j) = (9 * ys(i)(j) - ys(i - 2)(j) + 3 * h * (fp(j) + 2 * fs(i)(j) - fs(i - 1)(j))) / 8
                    pPrev(j) = yp(j) : cPrev(j) = yc(j)
                    yc(j) += 9 / 121 * (yp(j) - yc(j))
                Next
                first = False
            End If
            Dim d(n - 1) As Double
            f(xi, yc, d)
            ys.Add(yc) : fs.Add(d)
        Next
        Return ys(m)
    End Function

    Private Sub ODESolve(ByVal f As String, ByVal x0s As String, ByVal y0s As String, ByVal xs As String,
                         ByVal hs As String, ByVal eps As String, ByVal loopN As String, ByVal name As String, ByVal method As Integer)
        Dim x0, h, er, lp As Double
        Dim y0m As Matrix = Nothing, xm As Matrix = Nothing
        If ArgDouble(x0s, 2, x0) = False OrElse GetMatrixFromVar(y0s, 3, y0m) = False OrElse GetMatrixFromVar(xs, 4, xm) = False Then Return
        If ArgDouble(hs, 5, h) = False OrElse ArgDouble(eps, 6, er) = False OrElse ArgDouble(loopN, 7, lp) = False Then Return
        Dim n As Integer
        Dim fun As ModuleFun2.ODEFunPtr2 = ODECompile(ArgText(f), n)
        If fun Is Nothing Then Return
        Dim y() As Double = CopyArry2DTo1D(y0m.K1)
        If y.Length <> n Then DispContant("初值个数与方程个数不一致", False) : Return
        Dim xv() As Double = CopyArry2DTo1D(xm.K1)
        Dim ret(xv.Length - 1, n - 1) As Double
        Dim xc As Double = x0
        Try
            For i As Integer = 0 To xv.Length - 1
                Dim m As Integer = If(h > 0, Math.Max(1, CInt(Math.Ceiling(Math.Abs(xv(i) - xc) / h))), 1)
                Dim y1() As Double = If(xv(i) = xc, y, ODEInterval(fun, method, xc, y, xv(i), m))
                Dim k As Integer = 0
                While xv(i) <> xc AndAlso k < Math.Abs(lp)
                    m *= 2
                    Dim y2() As Double = ODEInterval(fun, method, xc, y, xv(i), m)
                    Dim d As Double = Enumerable.Range(0, n).Max(Function(j) Math.Abs(y2(j) - y1(j)))
                    y1 = y2
                    If d < Math.Abs(er) Then Exit While
                    k += 1
                End While
                y = y1 : xc = xv(i)
                For j As Integer = 0 To n - 1
                    ret(i, j) = y(j)
                Next
            Next
        Catch ex As Exception
            DispContant("运算出错:" & ex.Message, False)
            Return
        End Try
        ShowMatrix(ret, name)
    End Sub
End Class
