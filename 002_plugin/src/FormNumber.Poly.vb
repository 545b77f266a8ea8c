Imports System.Text.RegularExpressions
Partial Public Class FormNumber
    Inherits Form

    ' Commands of Case_p (FormNumber.CaseP.vb) on polynomials, polygons, planes, complex numbers,
    ' taxes, sound and Python. Coefficient vectors are in descending powers.

    ''' <summary>polyvalue(a,x): the polynomial with coefficients a at every element of x.</summary>
    Private Sub PolyValue(ByVal a As String, ByVal x As String)
        Dim ma As Matrix = Nothing, mx As Matrix = Nothing
        If Not GetMatrixFromVar(a, 1, ma) OrElse Not GetMatrixFromVar(x, 2, mx) Then Exit Sub
        Dim c() As Double = CopyArry2DTo1D(ma.K1)
        ShowMatrix(ModuleExportFun.PolyValue(c, mx.K1), 0)
    End Sub

    Private Shared Function PolyTrim(ByVal p() As Double) As Double()
        Dim k As Integer = 0
        While k < p.Length - 1 AndAlso p(k) = 0 : k += 1 : End While
        Return p.Skip(k).ToArray
    End Function

    ''' <summary>Quotient and remainder of a ÷ b (descending coefficients).</summary>
    Private Shared Sub PolyDivide(ByVal a() As Double, ByVal b() As Double, ByRef q() As Double, ByRef r() As Double)
        a = PolyTrim(a) : b = PolyTrim(b)
        r = CType(a.Clone, Double())
        If a.Length < b.Length Then q = {0} : Exit Sub
        ReDim q(a.Length - b.Length)
        For i As Integer = 0 To q.Length - 1
            q(i) = r(i) / b(0)
            For j As Integer = 0 To b.Length - 1 : r(i + j) -= q(i) * b(j) : Next
        Next
        r = PolyTrim(r.Skip(q.Length).ToArray)
        If r.Length = 0 Then r = {0}
    End Sub

    ''' <summary>polyadd/sub/mul/div/mod/factors(a,b): 1 a+b, 2 a−b, 3 a·b, 4 quotient and remainder, 5 remainder, 6 the greatest common factor (monic).</summary>
    Private Sub PolyRun(ByVal a As String, ByVal b As String, ByVal mode As Integer, ByVal name As String)
        Dim ma As Matrix = Nothing, mb As Matrix = Nothing
        If Not GetMatrixFromVar(a, 1, ma) OrElse Not GetMatrixFromVar(b, 2, mb) Then Exit Sub
        Dim p() As Double = CopyArry2DTo1D(ma.K1), q() As Double = CopyArry2DTo1D(mb.K1)
        If (mode >= 4) AndAlso PolyTrim(q).All(Function(v) v = 0) Then DispContant("第2个参数不能为零多项式", False) : Exit Sub
        Dim r() As Double, qq() As Double = Nothing, rr() As Double = Nothing
        Select Case mode
            Case 1, 2
                Dim n As Integer = Math.Max(p.Length, q.Length)
                ReDim r(n - 1)
                For i As Integer = 0 To n - 1
                    Dim x As Double = If(i - (n - p.Length) >= 0, p(i - (n - p.Length)), 0)
                    Dim y As Double = If(i - (n - q.Length) >= 0, q(i - (n - q.Length)), 0)
                    r(i) = If(mode = 1, x + y, x - y)
                Next
                r = PolyTrim(r)
            Case 3
                ReDim r(p.Length + q.Length - 2)
                For i As Integer = 0 To p.Length - 1
                    For j As Integer = 0 To q.Length - 1 : r(i + j) += p(i) * q(j) : Next
                Next
            Case 4
                PolyDivide(p, q, qq, rr)
                ShowMatrix(qq, 0) : ShowMatrix(rr, 1)
                Exit Sub
            Case 5
                PolyDivide(p, q, qq, rr) : r = rr
            Case Else
                Dim u() As Double = PolyTrim(p), v() As Double = PolyTrim(q)
                Dim sc As Double = Math.Max(u.Max(Function(t) Math.Abs(t)), v.Max(Function(t) Math.Abs(t)))
                While v.Length > 1 OrElse Math.Abs(v(0)) > 0.000000001 * sc
                    PolyDivide(u, v, qq, rr)
                    For i = 0 To rr.Length - 1
                        If Math.Abs(rr(i)) < 0.000000001 * sc Then rr(i) = 0
                    Next
                    u = v : v = PolyTrim(rr)
                    If v.Length = 1 AndAlso v(0) = 0 Then Exit While
                End While
                Dim lead As Double = u(0)
                r = u.Select(Function(t) t / lead).ToArray
        End Select
        ShowMatrix(r, 0)
    End Sub

    ''' <summary>Coefficients (ascending) of the named family of degree n; code as in Case_p (1 Laguerre … 21 Bessel), al the parameter of PolyGet2's families.</summary>
    Private Function PolyFamily(ByVal n As Integer, ByVal code As Integer, ByVal al As Double) As Double()
        Select Case code
            Case 7, 13, 20, 10 ' Bernoulli, Euler, Bell/Touchard: from their number sequences
                Dim r(n) As Double
                If code = 7 OrElse code = 13 Then
                    ' B_n(x) = Σ C(n,k) B_k x^(n−k); E_n(x) = Σ C(n,k) E_k/2^k (x−1/2)^(n−k)
                    Dim B(n) As Double
                    B(0) = 1
                    For m = 1 To n
                        Dim s As Double = 0
                        For k = 0 To m - 1 : s += Binom(m + 1, k) * B(k) : Next
                        B(m) = -s / (m + 1)
                    Next
                    If code = 7 Then
                        For k = 0 To n : r(n - k) = Binom(n, k) * B(k) : Next
                    Else
                        ' E_n(x) = 2/(n+1) (B_{n+1}(x) − 2^{n+1} B_{n+1}(x/2))
                        ReDim Preserve B(n + 1)
                        Dim s1 As Double = 0
                        For k = 0 To n : s1 += Binom(n + 2, k) * B(k) : Next
                        B(n + 1) = -s1 / (n + 2)
                        For j = 0 To n + 1
                            Dim c As Double = Binom(n + 1, j) * B(n + 1 - j) * (1 - 2 ^ (n + 1 - j))
                            If j <= n Then r(j) += 2 / (n + 1) * c
                        Next
                    End If
                Else
                    ' Touchard/Bell: T_n(x) = Σ S(n,k) x^k (Stirling numbers of the second kind)
                    Dim S(n, n) As Double
                    S(0, 0) = 1
                    For i = 1 To n
                        For k = 1 To i : S(i, k) = k * S(i - 1, k) + S(i - 1, k - 1) : Next
                    Next
                    For k = 0 To n : r(k) = S(n, k) : Next
                End If
                Return r
        End Select
        ' recurrences P(k+1) = (a + b x) P(k) + c P(k−1) (+ 2x for the spread polynomials)
        Dim p0() As Double, p1() As Double
        Select Case code
            Case 1 : p0 = {1} : p1 = {1, -1}
            Case -1 : p0 = {1} : p1 = {1 + al, -1}
            Case 2, 3, 103 : p0 = {1} : p1 = {0, 1}
            Case 4, 5 : p0 = {1} : p1 = {0, 2}
            Case 6, 11 : p0 = {0} : p1 = {1}
            Case 8, 102 : p0 = {2} : p1 = {0, 1}
            Case 9 : p0 = {0} : p1 = {0, 1}
            Case 12 : Return PolyRook(n)
            Case 21 : p0 = {1} : p1 = {1, 1}
            Case 101 : p0 = {1} : p1 = {0, 2 * al}
            Case Else : Return {0}
        End Select
        If n = 0 Then Return p0
        For k = 1 To n - 1
            Dim a As Double = 0, b As Double = 0, c As Double = 0
            Select Case code
                Case 1 : a = (2 * k + 1) / (k + 1) : b = -1 / (k + 1) : c = -k / (k + 1)
                Case -1 : a = (2 * k + 1 + al) / (k + 1) : b = -1 / (k + 1) : c = -(k + al) / (k + 1)
                Case 2 : b = (2 * k + 1) / (k + 1) : c = -k / (k + 1)
                Case 3, 5 : b = 2 : c = -1
                Case 4 : b = 2 : c = -2 * k
                Case 6, 8 : b = 1 : c = 1
                Case 11 : b = 2 : c = 1
                Case 9 : a = 2 : b = -4 : c = -1
                Case 21 : b = 2 * k + 1 : c = 1
                Case 101 : b = 2 * (k + al) / (k + 1) : c = -(k + 2 * al - 1) / (k + 1)
                Case 102, 103 : b = 1 : c = -al
            End Select
            Dim p2(Math.Max(p0.Length, p1.Length + 1) - 1) As Double
            For i = 0 To p1.Length - 1 : p2(i) += a * p1(i) : p2(i + 1) += b * p1(i) : Next
            For i = 0 To p0.Length - 1 : p2(i) += c * p0(i) : Next
            If code = 9 Then p2(1) += 2
            p0 = p1 : p1 = p2
        Next
        Return p1
    End Function

    ''' <summary>Rook polynomial of an n×n board: Σ k! C(n,k)² x^k.</summary>
    Private Shared Function PolyRook(ByVal n As Integer) As Double()
        Dim r(n) As Double, f As Double = 1
        For k = 0 To n
            If k > 0 Then f *= k
            r(k) = f * Binom(n, k) ^ 2
        Next
        Return r
    End Function

    Private Shared Function Binom(ByVal n As Integer, ByVal k As Integer) As Double
        Dim r As Double = 1
        For i = 1 To k : r = r * (n - k + i) / i : Next
        Return r
    End Function

    ''' <summary>Shows an ascending coefficient list descending, or its values at x.</summary>
    Private Sub PolyShow(ByVal asc() As Double, ByVal x As String)
        Dim d() As Double = asc.Reverse.ToArray
        If x = "" Then ShowMatrix(PolyTrim(d), 0) : Exit Sub
        Dim mx As Matrix = Nothing
        If Not GetMatrixFromVar(x, 2, mx) Then Exit Sub
        Dim r(mx.K1.GetLength(0) - 1, mx.K1.Length \ mx.K1.GetLength(0) - 1) As Double
        For i = 0 To r.GetLength(0) - 1
            For j = 0 To r.GetLength(1) - 1
                Dim s As Double = 0
                For Each c In d : s = s * mx.K1(i, j) + c : Next
                r(i, j) = s
            Next
        Next
        ShowMatrix(r, 0)
    End Sub

    Private Function PolyDegree(ByVal n0 As String, ByRef n As Integer) As Boolean
        Dim v As Double
        If Not ArgDouble(n0, 1, v) Then Return False
        If v < 0 OrElse v <> Math.Round(v) OrElse v > 170 Then DispContant("第1个参数必须为0-170的整数", False) : Return False
        n = CInt(v)
        Return True
    End Function

    ''' <summary>polylaguerre, polylegendre, polychebyshevt/u, polyhermite, ...(n[,x]): the coefficients of the degree-n polynomial, or its values at x.</summary>
    Private Sub PolyGet(ByVal n0 As String, ByVal x As String, ByVal code As String, ByVal name As String)
        Dim n As Integer
        If Not PolyDegree(n0, n) Then Exit Sub
        PolyShow(PolyFamily(n, CInt(code), 0), x)
    End Sub

    ''' <summary>polylaguerre2 (−1), polygegenbauer (1), polydicksond (2), polydicksone (3) (n,α[,x]).</summary>
    Private Sub PolyGet2(ByVal n0 As String, ByVal a0 As String, ByVal x As String, ByVal name As String, ByVal code As Integer)
        Dim n As Integer, al As Double
        If Not PolyDegree(n0, n) OrElse Not ArgDouble(a0, 2, al) Then Exit Sub
        PolyShow(PolyFamily(n, If(code = -1, -1, 100 + code), al), If(x = "", "", x))
    End Sub

    ''' <summary>polylaguerre/legendre/hermite(n,x): the values of the degree-n polynomial at x.</summary>
    Private Sub PolyRun(ByVal n0 As String, ByVal x As String, ByVal tp As ModuleFun.CalFunType_E)
        Dim n As Integer
        If Not PolyDegree(n0, n) Then Exit Sub
        Dim code As Integer = If(tp = ModuleFun.CalFunType_E.PolyLaguerre_E, 1, If(tp = ModuleFun.CalFunType_E.PolyLegendre_E, 2, 4))
        PolyShow(PolyFamily(n, code, 0), x)
    End Sub

    ''' <summary>polycreate(roots[,digits]): the polynomial with the given roots: its coefficients and its text with digits significant digits.</summary>
    Private Sub PolyCreate(ByVal roots As String, ByVal digits As String, ByVal name As String)
        Dim m As Matrix = Nothing, dg As Double
        If Not GetMatrixFromVar(roots, 1, m) OrElse Not ArgDouble(digits, 2, dg) Then Exit Sub
        Dim c() As Double = {1}
        For Each r As Double In CopyArry2DTo1D(m.K1)
            Dim t(c.Length) As Double
            For i = 0 To c.Length - 1 : t(i) += c(i) : t(i + 1) -= r * c(i) : Next
            c = t
        Next
        Dim s As New Text.StringBuilder, n As Integer = c.Length - 1
        For i = 0 To n
            If c(i) = 0 Then Continue For
            Dim v As String = Math.Abs(c(i)).ToString("G" & Math.Max(1, Math.Min(17, CInt(dg))).ToString)
            s.Append(If(c(i) < 0, "-", If(s.Length > 0, "+", "")))
            s.Append(If(n - i = 0, v, If(v = "1", "", v & "*") & "x" & If(n - i > 1, "^" & (n - i).ToString, "")))
        Next
        ShowMatrix(c, 0)
        ShowSym(If(s.Length = 0, "0", s.ToString), 1)
    End Sub

    ''' <summary>polyisok(p) (mode 0): 1 when the polygon (rows x,y) is simple; pointisinpoly(p,q) (mode 1): 1 for each point of q inside p.</summary>
    Private Sub PolyPoint(ByVal poly As String, ByVal pts As String, ByVal mode As Integer, ByVal name As String)
        Dim m As Matrix = Nothing
        If Not GetMatrixFromVar(poly, 1, m) Then Exit Sub
        If m.K1.Length <> 2 * m.K1.GetLength(0) OrElse m.K1.GetLength(0) < 3 Then DispContant("第1个参数必须是至少3行2列的矩阵", False) : Exit Sub
        Dim n As Integer = m.K1.GetLength(0)
        If mode = 0 Then
            Dim cross = Function(a As Integer, b As Integer, c As Integer) (m.K1(b, 0) - m.K1(a, 0)) * (m.K1(c, 1) - m.K1(a, 1)) - (m.K1(b, 1) - m.K1(a, 1)) * (m.K1(c, 0) - m.K1(a, 0))
            For i = 0 To n - 1
                For j = i + 1 To n - 1
                    Dim i2 = (i + 1) Mod n, j2 = (j + 1) Mod n
                    If i2 = j OrElse j2 = i Then Continue For
                    Dim d1 = cross(i, i2, j), d2 = cross(i, i2, j2), d3 = cross(j, j2, i), d4 = cross(j, j2, i2)
                    If ((d1 > 0 AndAlso d2 < 0) OrElse (d1 < 0 AndAlso d2 > 0)) AndAlso ((d3 > 0 AndAlso d4 < 0) OrElse (d3 < 0 AndAlso d4 > 0)) Then ShowMatrix(0.0, 0) : Exit Sub
                Next
            Next
            ShowMatrix(1.0, 0)
            Exit Sub
        End If
        Dim q As Matrix = Nothing
        If Not GetMatrixFromVar(pts, 2, q) Then Exit Sub
        If q.K1.Length <> 2 * q.K1.GetLength(0) Then DispContant("第2个参数必须是2列的矩阵", False) : Exit Sub
        Dim r(q.K1.GetLength(0) - 1, 0) As Double
        For k = 0 To q.K1.GetLength(0) - 1
            Dim x = q.K1(k, 0), y = q.K1(k, 1), inside As Boolean = False
            Dim j As Integer = n - 1
            For i = 0 To n - 1
                If (m.K1(i, 1) > y) <> (m.K1(j, 1) > y) AndAlso x < (m.K1(j, 0) - m.K1(i, 0)) * (y - m.K1(i, 1)) / (m.K1(j, 1) - m.K1(i, 1)) + m.K1(i, 0) Then inside = Not inside
                j = i
            Next
            r(k, 0) = If(inside, 1, 0)
        Next
        ShowMatrix(r, 0)
    End Sub

    ''' <summary>planefit(p): the least-squares plane z = a x + b y + c of the points (rows x,y,z): [a,b,c].</summary>
    Private Sub PlaneFit(ByVal p As String)
        Dim m As Matrix = Nothing
        If Not GetMatrixFromVar(p, 1, m) Then Exit Sub
        Dim n As Integer = m.K1.GetLength(0)
        If m.K1.Length <> 3 * n OrElse n < 3 Then DispContant("第1个参数必须是至少3行3列的矩阵", False) : Exit Sub
        Dim A(2, 2) As Double, d(2) As Double
        For i = 0 To n - 1
            Dim row() As Double = {m.K1(i, 0), m.K1(i, 1), 1}
            For r = 0 To 2
                d(r) += row(r) * m.K1(i, 2)
                For c = 0 To 2 : A(r, c) += row(r) * row(c) : Next
            Next
        Next
        If Not NLinSolveLinear(A, d) Then DispContant("点共线,无法拟合平面", False) : Exit Sub
        ShowMatrix(d, 0)
    End Sub

    ''' <summary>planeequ(p): the plane a x + b y + c z + d = 0 through the three points (rows) of p: [a,b,c,d].</summary>
    Private Sub PlaneEqu(ByVal p As String)
        Dim m As Matrix = Nothing
        If Not GetMatrixFromVar(p, 1, m) Then Exit Sub
        If m.K1.GetLength(0) <> 3 OrElse m.K1.Length <> 9 Then DispContant("第1个参数必须是3行3列的矩阵", False) : Exit Sub
        Dim u() As Double = {m.K1(1, 0) - m.K1(0, 0), m.K1(1, 1) - m.K1(0, 1), m.K1(1, 2) - m.K1(0, 2)}
        Dim v() As Double = {m.K1(2, 0) - m.K1(0, 0), m.K1(2, 1) - m.K1(0, 1), m.K1(2, 2) - m.K1(0, 2)}
        Dim a As Double = u(1) * v(2) - u(2) * v(1), b As Double = u(2) * v(0) - u(0) * v(2), c As Double = u(0) * v(1) - u(1) * v(0)
        If a = 0 AndAlso b = 0 AndAlso c = 0 Then DispContant("三点共线,无法确定平面", False) : Exit Sub
        ShowMatrix(New Double() {a, b, c, -(a * m.K1(0, 0) + b * m.K1(0, 1) + c * m.K1(0, 2))}, 0)
    End Sub

    ''' <summary>pluralrun: the value of a complex expression (i the imaginary unit) as [real, imaginary].</summary>
    Private Sub PluralRun(ByVal context As String, ByVal name As String)
        Dim f As String = Regex.Replace(context, "^\s*pluralrun\s*\((.*)\)\s*;?\s*$", "$1", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If f.Contains("=") Then f = f.Substring(f.LastIndexOf("=") + 1)
        f = getSymMatrix(f.Trim.Trim(""""c))
        Dim fun As NLinFun_D = NLinCompile({f}, {}, {}, True)
        If fun Is Nothing Then Exit Sub
        Dim r(1) As Double
        fun(New Double() {}, New Double() {}, r)
        ShowMatrix(r, 0)
    End Sub

    ''' <summary>pluralsolveequation(f,x[,x0[,...]]): complex roots of the equations f in the unknowns x, as real and imaginary parts.</summary>
    Private Sub PluralSolveEquation(ByVal arry() As String)
        NLinSolvePlural(arry, 1)
    End Sub

    ''' <summary>
    ''' paytax(income[,threshold[,special[,insurance]]]): the monthly individual income tax on
    ''' income (forward) or, paytaxinv, the income before tax that leaves income after tax; shows
    ''' [tax, income after tax] or [income before tax, tax].
    ''' </summary>
    Private Sub PayTax(ByVal x0 As String, ByVal th0 As String, ByVal sp0 As String, ByVal ins0 As String, ByVal forward As Boolean)
        Dim x, th, sp, ins As Double
        If Not ArgDouble(x0, 1, x) OrElse Not NLinNum(th0, 5000, 2, th) OrElse Not NLinNum(sp0, 0, 3, sp) OrElse Not NLinNum(ins0, 0, 4, ins) Then Exit Sub
        If x < 0 Then DispContant("第1个参数不能小于0", False) : Exit Sub
        Dim lim() As Double = {3000, 12000, 25000, 35000, 55000, 80000, Double.MaxValue}
        If forward Then
            Dim t As Double = TaxOf(x - th - sp - ins, lim)
            ShowMatrix(New Double() {t, x - ins - t}, 0)
        Else
            ' after-tax income grows with the income, so bisection finds the income
            Dim lo As Double = x, hi As Double = x * 3 + th + sp + ins + 1
            For i = 1 To 200
                Dim mid As Double = (lo + hi) / 2
                If mid - ins - TaxOf(mid - th - sp - ins, lim) < x Then lo = mid Else hi = mid
            Next
            Dim g As Double = Math.Round((lo + hi) / 2, 6)
            ShowMatrix(New Double() {g, TaxOf(g - th - sp - ins, lim)}, 0)
        End If
    End Sub

    ''' <summary>Tax of the taxable amount t in the brackets lim (3%,10%,20%,25%,30%,35%,45%).</summary>
    Private Shared Function TaxOf(ByVal t As Double, ByVal lim() As Double) As Double
        Dim rate() As Double = {0.03, 0.1, 0.2, 0.25, 0.3, 0.35, 0.45}
        Dim tax As Double = 0, low As Double = 0
        For k = 0 To rate.Length - 1
            If t <= low Then Exit For
            tax += (Math.Min(t, lim(k)) - low) * rate(k)
            low = lim(k)
        Next
        Return Math.Round(tax, 2)
    End Function

    ''' <summary>
    ''' paytaxsum(incomes[,threshold[,special[,insurance[,other]]]]): cumulative withholding over
    ''' the months of a year: the tax of each month and the total.
    ''' </summary>
    Private Sub PayTaxSum(ByVal x0 As String, ByVal th0 As String, ByVal sp0 As String, ByVal ins0 As String, ByVal ot0 As String)
        Dim m As Matrix = Nothing, th, sp, ins, ot As Double
        If Not GetMatrixFromVar(x0, 1, m) OrElse Not NLinNum(th0, 5000, 2, th) OrElse Not NLinNum(sp0, 0, 3, sp) OrElse Not NLinNum(ins0, 0, 4, ins) OrElse Not NLinNum(ot0, 0, 5, ot) Then Exit Sub
        Dim v() As Double = CopyArry2DTo1D(m.K1)
        If v.Length > 12 Then DispContant("第1个参数最多12个月的收入", False) : Exit Sub
        Dim lim() As Double = {36000, 144000, 300000, 420000, 660000, 960000, Double.MaxValue}
        Dim r(v.Length - 1) As Double, sum As Double = 0, paid As Double = 0
        For k = 0 To v.Length - 1
            sum += v(k) - th - sp - ins - ot
            r(k) = Math.Max(0, TaxOf(sum, lim) - paid)
            paid += r(k)
        Next
        ShowMatrix(r, 0)
        ShowMatrix(paid, 1)
    End Sub

    ''' <summary>
    ''' playvolice(y,rate[,bits[,channels[,file]]]): writes the samples y (−1..1) as a PCM wave
    ''' file and plays it. Where no sound device answers, the file stays and the message says so.
    ''' </summary>
    Private Sub PlayVolice(ByVal arry() As String)
        ReDim Preserve arry(4)
        Dim m As Matrix = Nothing, rate, bits, ch As Double
        If Not GetMatrixFromVar(arry(0), 1, m) OrElse Not ArgDouble(arry(1), 2, rate) OrElse Not NLinNum(arry(2), 16, 3, bits) OrElse Not NLinNum(arry(3), 1, 4, ch) Then Exit Sub
        If bits <> 8 AndAlso bits <> 16 Then DispContant("第3个参数只能为8或16", False) : Exit Sub
        If rate < 1 OrElse ch < 1 Then DispContant("参数范围有误", False) : Exit Sub
        Dim v() As Double = CopyArry2DTo1D(m.K1)
        Dim f As String = If(arry(4) = "", IO.Path.Combine(IO.Path.GetTempPath, "playvolice.wav"), ArgText(arry(4)))
        Dim bps As Integer = CInt(bits) \ 8
        Using fs As New IO.FileStream(f, IO.FileMode.Create), w As New IO.BinaryWriter(fs)
            w.Write(System.Text.Encoding.ASCII.GetBytes("RIFF")) : w.Write(36 + v.Length * bps)
            w.Write(System.Text.Encoding.ASCII.GetBytes("WAVEfmt ")) : w.Write(16) : w.Write(CShort(1)) : w.Write(CShort(ch))
            w.Write(CInt(rate)) : w.Write(CInt(rate * ch * bps)) : w.Write(CShort(ch * bps)) : w.Write(CShort(bits))
            w.Write(System.Text.Encoding.ASCII.GetBytes("data")) : w.Write(v.Length * bps)
            For Each s As Double In v
                s = Math.Max(-1, Math.Min(1, s))
                If bps = 1 Then w.Write(CByte(Math.Round((s + 1) * 127.5))) Else w.Write(CShort(Math.Round(s * 32767)))
            Next
        End Using
        ' played through the program's MCI player (winmm), as the music commands are
        Dim ret As New System.Text.StringBuilder(256)
        Dim err As Integer = mciSendStringA("open """ & f & """ alias playvolice", ret, 256, 0)
        If err = 0 Then err = mciSendStringA("play playvolice", ret, 256, 0)
        If err = 0 Then
            DispContant("正在播放:" & f, False)
        Else
            DispContant("声音文件已生成:" & f & ",播放失败:" & err.ToString, False)
        End If
    End Sub

    ''' <summary>python(file or code[,args...]): runs the script with the machine's Python and shows what it prints.</summary>
    Private Sub RunPython(ByVal arry() As String)
        If arry.Length = 0 OrElse arry(0) = "" Then DispContant("Python只接受1个以上参数", False) : Exit Sub
        Dim f As String = ArgText(arry(0)), tmp As String = ""
        If Not IO.File.Exists(f) Then
            tmp = IO.Path.Combine(IO.Path.GetTempPath, "sk_python_" & Environment.TickCount.ToString & ".py")
            IO.File.WriteAllText(tmp, f)
            f = tmp
        End If
        Dim psi As New ProcessStartInfo(If(Environment.OSVersion.Platform = PlatformID.Unix, "python3", "python"))
        psi.Arguments = """" & f & """ " & String.Join(" ", arry.Skip(1).Select(Function(s) """" & ArgText(s) & """"))
        psi.UseShellExecute = False : psi.RedirectStandardOutput = True : psi.RedirectStandardError = True : psi.CreateNoWindow = True
        Try
            Using p As Process = Process.Start(psi)
                Dim er As Threading.Tasks.Task(Of String) = p.StandardError.ReadToEndAsync(), o As String = p.StandardOutput.ReadToEnd
                p.WaitForExit()
                If er.Result.Trim <> "" AndAlso p.ExitCode <> 0 Then DispContant(er.Result.TrimEnd, False) Else ShowSym(o.TrimEnd, 0)
            End Using
        Catch ex As Exception
            DispContant("无法运行Python:" & ex.Message, False)
        Finally
            If tmp <> "" Then IO.File.Delete(tmp)
        End Try
    End Sub

End Class
