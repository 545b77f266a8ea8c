Imports System.Numerics

''' <summary>
''' ClassMatrix members behind the command helpers of the command window (FormNumber): big integers, band and
''' least-squares solves, fits, linear programs (through MathLib's lineProg_*), SE3 Lie-group
''' formulas, point clouds, image-to-text, files, ping and reflection.
''' </summary>
Partial Public Class ClassMatrix

#Region "shared numerics"
    Private Shared H2Rnd As New Random()

    Private Shared Function H2Flat(ByRef x(,) As Double) As Double()
        Dim r(x.Length - 1) As Double, k As Integer = 0
        For i As Integer = 0 To x.GetLength(0) - 1
            For j As Integer = 0 To x.GetLength(1) - 1
                r(k) = x(i, j) : k += 1
            Next
        Next
        Return r
    End Function

    ''' <summary>Least-squares solution of a·x = b (a square or tall), Nothing when rank-deficient.</summary>
    Private Function H2LS(ByRef a(,) As Double, ByRef b() As Double) As Double()
        Dim bb(b.Length - 1, 0) As Double, x(,) As Double = Nothing
        For i As Integer = 0 To b.Length - 1
            bb(i, 0) = b(i)
        Next
        If Not Math_Matrix_GolubSolve(a, a.GetLength(0), bb, 1.0E-300, x) Then Return Nothing
        Return H2Flat(x)
    End Function

    ''' <summary>Eigen-decomposition of a symmetric matrix (cyclic Jacobi), eigenvalues descending, vectors in columns.</summary>
    Private Shared Sub H2Eig(ByVal s(,) As Double, ByRef vals() As Double, ByRef vecs(,) As Double)
        Dim n As Integer = s.GetLength(0)
        Dim a(,) As Double = CType(s.Clone, Double(,))
        Dim v(n - 1, n - 1) As Double
        For i As Integer = 0 To n - 1
            v(i, i) = 1
        Next
        For sweep As Integer = 1 To 100
            Dim off As Double = 0
            For p As Integer = 0 To n - 2
                For q As Integer = p + 1 To n - 1
                    off += a(p, q) * a(p, q)
                Next
            Next
            If off < 1.0E-30 Then Exit For
            For p As Integer = 0 To n - 2
                For q As Integer = p + 1 To n - 1
                    If Math.Abs(a(p, q)) < 1.0E-300 Then Continue For
                    Dim th As Double = (a(q, q) - a(p, p)) / (2 * a(p, q))
                    Dim t As Double = Math.Sign(th) / (Math.Abs(th) + Math.Sqrt(th * th + 1))
                    If th = 0 Then t = 1
                    Dim c As Double = 1 / Math.Sqrt(t * t + 1), sn As Double = t * c
                    For k As Integer = 0 To n - 1
                        Dim akp As Double = a(k, p), akq As Double = a(k, q)
                        a(k, p) = c * akp - sn * akq : a(k, q) = sn * akp + c * akq
                    Next
                    For k As Integer = 0 To n - 1
                        Dim apk As Double = a(p, k), aqk As Double = a(q, k)
                        a(p, k) = c * apk - sn * aqk : a(q, k) = sn * apk + c * aqk
                    Next
                    For k As Integer = 0 To n - 1
                        Dim vkp As Double = v(k, p), vkq As Double = v(k, q)
                        v(k, p) = c * vkp - sn * vkq : v(k, q) = sn * vkp + c * vkq
                    Next
                Next
            Next
        Next
        Dim idx(n - 1) As Integer, d(n - 1) As Double
        For i As Integer = 0 To n - 1
            idx(i) = i : d(i) = -a(i, i)
        Next
        Array.Sort(d, idx)
        ReDim vals(n - 1), vecs(n - 1, n - 1)
        For i As Integer = 0 To n - 1
            vals(i) = -d(i)
            For k As Integer = 0 To n - 1
                vecs(k, i) = v(k, idx(i))
            Next
        Next
    End Sub

    Private Shared Function H2Sse(ByRef r() As Double) As Double
        Dim s As Double = 0
        For Each v As Double In r
            s += v * v
        Next
        Return If(Double.IsNaN(s), Double.PositiveInfinity, s)
    End Function

    ''' <summary>Levenberg–Marquardt on the residual vector res(p) with a numerical Jacobian; returns the final sum of squares.</summary>
    Private Function H2LM(ByVal res As Func(Of Double(), Double()), ByRef p() As Double, ByVal iters As Integer) As Double
        Dim lam As Double = 0.001, r() As Double = res(p), e As Double = H2Sse(r)
        Dim n As Integer = p.Length
        For it As Integer = 1 To iters
            Dim m As Integer = r.Length
            Dim J(m - 1, n - 1) As Double
            For k As Integer = 0 To n - 1
                Dim h As Double = 0.0000001 * Math.Max(1, Math.Abs(p(k)))
                Dim pk() As Double = CType(p.Clone, Double())
                pk(k) += h
                Dim rk() As Double = res(pk)
                For i As Integer = 0 To m - 1
                    J(i, k) = (rk(i) - r(i)) / h
                Next
            Next
            Dim JtJ(n - 1, n - 1) As Double, g(n - 1) As Double
            For u As Integer = 0 To n - 1
                For i As Integer = 0 To m - 1
                    g(u) -= J(i, u) * r(i)
                Next
                For w As Integer = 0 To n - 1
                    For i As Integer = 0 To m - 1
                        JtJ(u, w) += J(i, u) * J(i, w)
                    Next
                Next
            Next
            Dim improved As Boolean = False
            Do While lam < 10000000000.0
                Dim Am(n - 1, n - 1) As Double
                For u As Integer = 0 To n - 1
                    For w As Integer = 0 To n - 1
                        Am(u, w) = JtJ(u, w)
                    Next
                    Am(u, u) += lam * Math.Max(JtJ(u, u), 1.0E-12)
                Next
                Dim d() As Double = H2LS(Am, g)
                If d IsNot Nothing Then
                    Dim pn(n - 1) As Double
                    For k As Integer = 0 To n - 1
                        pn(k) = p(k) + d(k)
                    Next
                    Dim rn() As Double = res(pn), en As Double = H2Sse(rn)
                    If en < e Then
                        improved = (e - en) > 1.0E-15 * e
                        p = pn : r = rn : e = en : lam = Math.Max(lam / 10, 1.0E-12)
                        Exit Do
                    End If
                End If
                lam *= 10
            Loop
            If Not improved Then Exit For
        Next
        Return e
    End Function

    ''' <summary>
    ''' Differential evolution in the box [lo, hi] from the start x (one bird), nbird birds and at
    ''' most loops generations; stops once the cost reaches target. x gets the best point, iters
    ''' the generations run; returns the best cost.
    ''' </summary>
    Private Shared Function H2DE(ByVal cost As Func(Of Double(), Double), ByRef x() As Double, ByRef lo() As Double, ByRef hi() As Double, ByVal nbird As Integer, ByVal loops As Integer, ByVal target As Double, ByRef iters As Integer) As Double
        Dim n As Integer = x.Length, np As Integer = Math.Max(4, nbird)
        Dim pop(np - 1)() As Double, f(np - 1) As Double, best As Integer = 0
        Dim fc As Func(Of Double(), Double) = Function(v)
                                                  Dim c As Double = cost(v)
                                                  Return If(Double.IsNaN(c), Double.PositiveInfinity, c)
                                              End Function
        For i As Integer = 0 To np - 1
            pop(i) = New Double(n - 1) {}
            For j As Integer = 0 To n - 1
                pop(i)(j) = If(i = 0, Math.Min(hi(j), Math.Max(lo(j), x(j))), lo(j) + H2Rnd.NextDouble * (hi(j) - lo(j)))
            Next
            f(i) = fc(pop(i))
            If f(i) < f(best) Then best = i
        Next
        iters = 0
        Do While iters < loops AndAlso f(best) > target
            iters += 1
            For i As Integer = 0 To np - 1
                Dim r1, r2, r3 As Integer
                Do : r1 = H2Rnd.Next(np) : Loop While r1 = i
                Do : r2 = H2Rnd.Next(np) : Loop While r2 = i Or r2 = r1
                Do : r3 = H2Rnd.Next(np) : Loop While r3 = i Or r3 = r1 Or r3 = r2
                Dim jr As Integer = H2Rnd.Next(n), tr(n - 1) As Double
                For j As Integer = 0 To n - 1
                    If j = jr OrElse H2Rnd.NextDouble < 0.9 Then
                        tr(j) = Math.Min(hi(j), Math.Max(lo(j), pop(r1)(j) + 0.7 * (pop(r2)(j) - pop(r3)(j))))
                    Else
                        tr(j) = pop(i)(j)
                    End If
                Next
                Dim ft As Double = fc(tr)
                If ft <= f(i) Then
                    pop(i) = tr : f(i) = ft
                    If ft < f(best) Then best = i
                End If
            Next
        Loop
        x = CType(pop(best).Clone, Double())
        Return f(best)
    End Function
#End Region

#Region "big integers"
    ' A big number is an Int64 array of base-10^9 limbs, least significant first (the form that
    ' FormNumber's BigNumberGCD_Call_Disp prints); the arithmetic runs on BigInteger.
    Private Const H2Base As Long = 1000000000

    Private Shared Function H2ToBig(ByRef v() As Long) As BigInteger
        Dim r As BigInteger = BigInteger.Zero
        For i As Integer = v.Length - 1 To 0 Step -1
            r = r * H2Base + v(i)
        Next
        Return r
    End Function

    Private Shared Function H2FromBig(ByVal b As BigInteger) As Long()
        Dim l As New List(Of Long)
        b = BigInteger.Abs(b)
        Do
            Dim rm As BigInteger
            b = BigInteger.DivRem(b, H2Base, rm)
            l.Add(CLng(rm))
        Loop While b.Sign > 0
        Return l.ToArray
    End Function

    ''' <summary>Extended Euclid: a·x + b·y = gcd(a, b) for a, b ≥ 0.</summary>
    Private Shared Function H2ExtGcd(ByVal a As BigInteger, ByVal b As BigInteger, ByRef x As BigInteger, ByRef y As BigInteger) As BigInteger
        Dim x0 As BigInteger = 1, y0 As BigInteger = 0, x1 As BigInteger = 0, y1 As BigInteger = 1
        While Not b.IsZero
            Dim r As BigInteger
            Dim q As BigInteger = BigInteger.DivRem(a, b, r)
            a = b : b = r
            Dim t As BigInteger = x0 - q * x1 : x0 = x1 : x1 = t
            t = y0 - q * y1 : y0 = y1 : y1 = t
        End While
        x = x0 : y = y0
        Return a
    End Function

    Private Shared Function H2Mod(ByVal a As BigInteger, ByVal m As BigInteger) As BigInteger
        Dim r As BigInteger = BigInteger.Remainder(a, m)
        If r.Sign < 0 Then r += m
        Return r
    End Function

    ''' <summary>
    ''' Reads a signed decimal number: intPart gets the digits before the point (no sign, no
    ''' leading zeros), fracPart those after it, isOver0 whether it is not negative. False when s
    ''' is no number.
    ''' </summary>
    Public Function BigNumberGet(ByVal s As String, ByRef intPart As String, ByRef fracPart As String, ByRef isOver0 As Boolean) As Boolean
        Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(If(s, "").Trim, "^([+-]?)(\d+)(?:\.(\d*))?$")
        If Not m.Success Then Return False
        isOver0 = m.Groups(1).Value <> "-"
        intPart = m.Groups(2).Value.TrimStart("0"c)
        If intPart = "" Then intPart = "0"
        fracPart = m.Groups(3).Value
        Return True
    End Function

    ''' <summary>Decimal digits to base-10^9 limbs (the sign is dropped).</summary>
    Public Sub BigNumberGetArry(ByVal s As String, ByRef v() As Long)
        v = H2FromBig(BigInteger.Parse(s.Trim))
    End Sub

    Public Function BigNumberToString(ByRef v() As Long) As String
        Return H2ToBig(v).ToString
    End Function

    ''' <summary>x·a + y·b = g = gcd(a, b) on the magnitudes; xPos and yPos tell the signs of x and y.</summary>
    Public Sub BigNumberExtendGCD(ByRef a() As Long, ByRef b() As Long, ByRef x() As Long, ByRef y() As Long, ByRef g() As Long, ByRef xPos As Boolean, ByRef yPos As Boolean)
        Dim bx, by As BigInteger
        g = H2FromBig(H2ExtGcd(H2ToBig(a), H2ToBig(b), bx, by))
        x = H2FromBig(bx) : xPos = bx.Sign >= 0
        y = H2FromBig(by) : yPos = by.Sign >= 0
    End Sub

    ''' <summary>
    ''' One integer solution of a·x + b·y = c (signs in fa, fb, fc), the one with the least x ≥ 0;
    ''' returns 0 when there is none, else 1.
    ''' </summary>
    Public Function BigNumberIndeterminateEquation21(ByRef a() As Long, ByRef b() As Long, ByRef c() As Long, ByVal fa As Boolean, ByVal fb As Boolean, ByVal fc As Boolean,
                                                     ByRef x() As Long, ByRef y() As Long, ByRef fx As Boolean, ByRef fy As Boolean) As Integer
        Dim A1 As BigInteger = H2ToBig(a), B1 As BigInteger = H2ToBig(b), C1 As BigInteger = H2ToBig(c)
        If Not fa Then A1 = -A1
        If Not fb Then B1 = -B1
        If Not fc Then C1 = -C1
        Dim gx, gy As BigInteger
        Dim g As BigInteger = H2ExtGcd(BigInteger.Abs(A1), BigInteger.Abs(B1), gx, gy)
        Dim X1, Y1 As BigInteger
        If g.IsZero Then
            If Not C1.IsZero Then Return 0
        Else
            If Not BigInteger.Remainder(C1, g).IsZero Then Return 0
            Dim k As BigInteger = BigInteger.Divide(C1, g)
            X1 = gx * A1.Sign * k : Y1 = gy * B1.Sign * k
            Dim dx As BigInteger = BigInteger.Divide(B1, g), dy As BigInteger = BigInteger.Divide(A1, g)
            If Not dx.IsZero Then
                Dim t As BigInteger = BigInteger.Divide(H2Mod(X1, BigInteger.Abs(dx)) - X1, dx)
                X1 += t * dx : Y1 -= t * dy
            End If
        End If
        x = H2FromBig(X1) : fx = X1.Sign >= 0
        y = H2FromBig(Y1) : fy = Y1.Sign >= 0
        Return 1
    End Function

    ''' <summary>
    ''' The system a_i·x ≡ b_i (mod m_i) (A1 = a, A2 = b, A3 = m). Each congruence is reduced to
    ''' x ≡ c_i (mod n_i), then by the Chinese remainder theorem M = Π n_i, M_i = M / n_i,
    ''' y_i = M_i⁻¹ mod n_i; x = Σ c_i·M_i·y_i, M_Inverse = Σ M_i·y_i and the least solution is
    ''' x mod M. False when a congruence has no solution or the reduced moduli share a factor.
    ''' </summary>
    Public Function BgLinearCongruenceEquation(ByRef A1() As ClassBgInteger, ByRef A2() As ClassBgInteger, ByRef A3() As ClassBgInteger,
                                               ByRef M As ClassBgInteger, ByRef M_Inverse As ClassBgInteger, ByRef x As ClassBgInteger, ByRef minX As ClassBgInteger) As Boolean
        Dim n As Integer = A1.Length
        Dim c(n - 1), nm(n - 1) As BigInteger
        Dim MM As BigInteger = 1, sx As BigInteger = 0, sInv As BigInteger = 0, ok As Boolean = True
        For i As Integer = 0 To n - 1
            Dim a As BigInteger = H2ToBig(A1(i).Value), b As BigInteger = H2ToBig(A2(i).Value), md As BigInteger = H2ToBig(A3(i).Value)
            If md.IsZero Then Return False
            Dim u, v As BigInteger
            Dim g As BigInteger = H2ExtGcd(H2Mod(a, md), md, u, v)
            If g.IsZero OrElse Not BigInteger.Remainder(b, g).IsZero Then Return False
            nm(i) = BigInteger.Divide(md, g)
            c(i) = H2Mod(BigInteger.Divide(b, g) * u, nm(i))
            MM *= nm(i)
        Next
        For i As Integer = 0 To n - 1
            Dim Mi As BigInteger = BigInteger.Divide(MM, nm(i)), yi, t As BigInteger
            If Not H2ExtGcd(H2Mod(Mi, nm(i)), nm(i), yi, t).IsOne Then ok = False
            yi = H2Mod(yi, nm(i))
            sx += c(i) * Mi * yi
            sInv += Mi * yi
        Next
        M.Value = H2FromBig(MM) : M.IsOver0 = True
        M_Inverse.Value = H2FromBig(sInv) : M_Inverse.IsOver0 = True
        x.Value = H2FromBig(sx) : x.IsOver0 = True
        If Not ok Then Return False
        minX.Value = H2FromBig(H2Mod(sx, MM)) : minX.IsOver0 = True
        Return True
    End Function

    ''' <summary>A positive integer written as its prime factors, e.g. 360 gives 2^3*3^2*5 ("" when s is no positive integer).</summary>
    Public Function BgExpressRun(ByVal s As String) As String
        Dim n As BigInteger
        If Not BigInteger.TryParse(If(s, "").Trim, n) OrElse n.Sign <= 0 Then Return ""
        If n.IsOne Then Return "1"
        Dim parts As New List(Of String), p As Long = 2
        While p < 10000000 AndAlso New BigInteger(p) * p <= n
            Dim e As Integer = 0
            While BigInteger.Remainder(n, p).IsZero
                n = BigInteger.Divide(n, p) : e += 1
            End While
            If e > 0 Then parts.Add(If(e = 1, p.ToString, p.ToString & "^" & e.ToString))
            p += If(p = 2, 1, 2)
        End While
        If Not n.IsOne Then parts.Add(n.ToString)
        Return String.Join("*", parts)
    End Function
#End Region

#Region "solves and fits"
    ''' <summary>
    ''' Householder least squares (Golub): x minimises |A·x - b| over the first m rows of A;
    ''' False when a column norm falls to eps or below (rank-deficient) or m is below the columns.
    ''' </summary>
    Public Function Math_Matrix_GolubSolve(ByRef A(,) As Double, ByVal m As Integer, ByRef b(,) As Double, ByVal eps As Double, ByRef x(,) As Double) As Boolean
        Dim n As Integer = A.GetLength(1), nb As Integer = b.GetLength(1)
        If m < n Then Return False
        Dim q(m - 1, n - 1) As Double, c(m - 1, nb - 1) As Double
        For i As Integer = 0 To m - 1
            For j As Integer = 0 To n - 1
                q(i, j) = A(i, j)
            Next
            For j As Integer = 0 To nb - 1
                c(i, j) = b(i, j)
            Next
        Next
        Dim v(m - 1) As Double
        For k As Integer = 0 To n - 1
            Dim s As Double = 0
            For i As Integer = k To m - 1
                s += q(i, k) * q(i, k)
            Next
            s = Math.Sqrt(s)
            If s <= eps Then Return False
            Dim alpha As Double = If(q(k, k) > 0, -s, s), vv As Double = 0
            For i As Integer = k To m - 1
                v(i) = q(i, k)
            Next
            v(k) -= alpha
            For i As Integer = k To m - 1
                vv += v(i) * v(i)
            Next
            If vv = 0 Then Continue For
            For j As Integer = k To n - 1
                Dim d As Double = 0
                For i As Integer = k To m - 1
                    d += v(i) * q(i, j)
                Next
                d = 2 * d / vv
                For i As Integer = k To m - 1
                    q(i, j) -= d * v(i)
                Next
            Next
            For j As Integer = 0 To nb - 1
                Dim d As Double = 0
                For i As Integer = k To m - 1
                    d += v(i) * c(i, j)
                Next
                d = 2 * d / vv
                For i As Integer = k To m - 1
                    c(i, j) -= d * v(i)
                Next
            Next
        Next
        ReDim x(n - 1, nb - 1)
        For j As Integer = 0 To nb - 1
            For i As Integer = n - 1 To 0 Step -1
                Dim s As Double = c(i, j)
                For k As Integer = i + 1 To n - 1
                    s -= q(i, k) * x(k, j)
                Next
                x(i, j) = s / q(i, i)
            Next
        Next
        Return True
    End Function

    ''' <summary>
    ''' Band LU without pivoting for a strictly diagonally dominant A stored by diagonals: row i of
    ''' the n×(2p+1) store holds A(i, i-p) … A(i, i+p), the main diagonal in column p. Returns 1 on
    ''' success, 0 for a zero pivot, -1 for an even column count, -2 for fewer rows than columns.
    ''' </summary>
    Public Function Math_DiagSolve(ByRef A(,) As Double, ByRef B(,) As Double, ByRef X(,) As Double) As Integer
        Dim n As Integer = A.GetLength(0), w As Integer = A.GetLength(1)
        If w Mod 2 = 0 Then Return -1
        If n < w Then Return -2
        Dim p As Integer = w \ 2
        Dim a1(,) As Double = CType(A.Clone, Double(,)), y(n - 1) As Double
        For i As Integer = 0 To n - 1
            y(i) = B(i, 0)
        Next
        For k As Integer = 0 To n - 1
            Dim piv As Double = a1(k, p)
            If piv = 0 Then Return 0
            For i As Integer = k + 1 To Math.Min(n - 1, k + p)
                Dim f As Double = a1(i, k - i + p) / piv
                For j As Integer = k + 1 To Math.Min(n - 1, k + p)
                    a1(i, j - i + p) -= f * a1(k, j - k + p)
                Next
                y(i) -= f * y(k)
            Next
        Next
        ReDim X(n - 1, 0)
        For i As Integer = n - 1 To 0 Step -1
            Dim s As Double = y(i)
            For j As Integer = i + 1 To Math.Min(n - 1, i + p)
                s -= a1(i, j - i + p) * X(j, 0)
            Next
            X(i, 0) = s / a1(i, p)
        Next
        Return 1
    End Function

    ''' <summary>
    ''' y ≈ (p0 + p1·x + … + pm·x^m) / (1 + q1·x + … + qn·x^n), linearised as y = P(x) - y·(Q(x)-1) and
    ''' solved by least squares; K1 gets p, K2 gets q (K2(0,0) = 1). Returns the sum of squared
    ''' errors of the fitted rational function (NaN when the system is rank-deficient).
    ''' </summary>
    Public Function RationalFit(ByRef y(,) As Double, ByRef x(,) As Double, ByRef K1(,) As Double, ByRef K2(,) As Double) As Double
        Dim xs() As Double = H2Flat(x), ys() As Double = H2Flat(y)
        Dim m As Integer = K1.GetLength(1) - 1, n As Integer = K2.GetLength(1) - 1, N1 As Integer = xs.Length
        Dim A(N1 - 1, m + n) As Double
        For i As Integer = 0 To N1 - 1
            For j As Integer = 0 To m
                A(i, j) = xs(i) ^ j
            Next
            For k As Integer = 1 To n
                A(i, m + k) = -ys(i) * xs(i) ^ k
            Next
        Next
        If N1 < m + n + 1 Then Return Double.NaN
        Dim s() As Double = H2LS(A, ys)
        If s Is Nothing Then Return Double.NaN
        ReDim K1(0, m), K2(0, n)
        For j As Integer = 0 To m
            K1(0, j) = s(j)
        Next
        K2(0, 0) = 1
        For k As Integer = 1 To n
            K2(0, k) = s(m + k)
        Next
        Dim e As Double = 0
        For i As Integer = 0 To N1 - 1
            Dim P As Double = 0, Q As Double = 0
            For j As Integer = m To 0 Step -1
                P = P * xs(i) + K1(0, j)
            Next
            For k As Integer = n To 0 Step -1
                Q = Q * xs(i) + K2(0, k)
            Next
            e += (ys(i) - P / Q) ^ 2
        Next
        Return e
    End Function

    ''' <summary>
    ''' Sum of squares for y ≈ bc + Σ X12_i·exp(b_i·x + c_i·x²) with b and c fixed; bc and X12 by
    ''' least squares.
    ''' </summary>
    Private Function H2ExpLin(ByRef x() As Double, ByRef y(,) As Double, ByRef p() As Double, ByRef bc As Double, ByRef X12() As Double) As Double
        Dim n As Integer = p.Length \ 2, m As Integer = x.Length
        Dim A(m - 1, n) As Double, ys(m - 1) As Double
        For i As Integer = 0 To m - 1
            A(i, 0) = 1 : ys(i) = y(i, 0)
            For k As Integer = 0 To n - 1
                A(i, k + 1) = Math.Exp(p(k) * x(i) + p(n + k) * x(i) * x(i))
                If Double.IsInfinity(A(i, k + 1)) Or Double.IsNaN(A(i, k + 1)) Then Return Double.PositiveInfinity
            Next
        Next
        Dim s() As Double = H2LS(A, ys)
        If s Is Nothing Then Return Double.PositiveInfinity
        bc = s(0)
        ReDim X12(n - 1)
        Dim e As Double = 0
        For i As Integer = 0 To m - 1
            Dim f As Double = s(0)
            For k As Integer = 0 To n - 1
                X12(k) = s(k + 1)
                f += s(k + 1) * A(i, k + 1)
            Next
            e += (ys(i) - f) ^ 2
        Next
        Return If(Double.IsNaN(e), Double.PositiveInfinity, e)
    End Function

    ''' <summary>
    ''' Fits y ≈ bc + Σ X12_i·exp(b_i·x + c_i·x²): b and c by differential evolution within their
    ''' bounds (nbird birds, at most loopSum generations, stopping at the error target), bc and
    ''' X12 by least squares. b0, c0 give the start and receive the result; error0 gets the sum
    ''' of squares.
    ''' </summary>
    Public Sub ExpFitGA(ByRef x() As Double, ByRef y(,) As Double, ByVal loopSum As Integer, ByRef error0 As Double, ByVal nbird As Integer,
                        ByRef b0() As Double, ByRef bMax() As Double, ByRef bMin() As Double, ByRef c0() As Double, ByRef cMax() As Double, ByRef cMin() As Double,
                        ByRef bc As Double, ByRef X12() As Double)
        Dim n As Integer = b0.Length
        Dim p(2 * n - 1), lo(2 * n - 1), hi(2 * n - 1) As Double
        For k As Integer = 0 To n - 1
            p(k) = b0(k) : lo(k) = Math.Min(bMin(k), bMax(k)) : hi(k) = Math.Max(bMin(k), bMax(k))
            p(n + k) = c0(k) : lo(n + k) = Math.Min(cMin(k), cMax(k)) : hi(n + k) = Math.Max(cMin(k), cMax(k))
        Next
        Dim xx() As Double = x, yy(,) As Double = y, it As Integer
        Dim cost As Func(Of Double(), Double) = Function(v)
                                                    Dim b As Double, w() As Double = Nothing
                                                    Return H2ExpLin(xx, yy, v, b, w)
                                                End Function
        H2DE(cost, p, lo, hi, nbird, loopSum, error0, it)
        error0 = H2ExpLin(x, y, p, bc, X12)
        For k As Integer = 0 To n - 1
            b0(k) = p(k) : c0(k) = p(n + k)
        Next
    End Sub

    ''' <summary>
    ''' Fits a circular cylinder to the points (X, Y, Z) by Levenberg–Marquardt: the axis passes
    ''' (b, d, 0) with direction (a, c, 1); abc gets [a, b, c, d] and the radius is returned.
    ''' </summary>
    Public Function CylindricalSurfaceFit(ByRef X() As Double, ByRef Y() As Double, ByRef Z() As Double, ByRef abc(,) As Double) As Double
        Dim n As Integer = X.Length, xs() As Double = X, ys() As Double = Y, zs() As Double = Z
        Dim dist As Func(Of Double(), Integer, Double) =
            Function(p, i)
                Dim u() As Double = {p(0), p(2), 1}, w() As Double = {xs(i) - p(1), ys(i) - p(3), zs(i)}
                Dim cx As Double = w(1) * u(2) - w(2) * u(1), cy As Double = w(2) * u(0) - w(0) * u(2), cz As Double = w(0) * u(1) - w(1) * u(0)
                Return Math.Sqrt((cx * cx + cy * cy + cz * cz) / (u(0) * u(0) + u(1) * u(1) + 1))
            End Function
        Dim p0(4) As Double
        For i As Integer = 0 To n - 1
            p0(1) += xs(i) / n : p0(3) += ys(i) / n
        Next
        For i As Integer = 0 To n - 1
            p0(4) += dist(p0, i) / n
        Next
        Dim res As Func(Of Double(), Double()) = Function(p)
                                                     Dim r(n - 1) As Double
                                                     For i As Integer = 0 To n - 1
                                                         r(i) = dist(p, i) - p(4)
                                                     Next
                                                     Return r
                                                 End Function
        H2LM(res, p0, 500)
        ReDim abc(0, 3)
        For k As Integer = 0 To 3
            abc(0, k) = p0(k)
        Next
        Return Math.Abs(p0(4))
    End Function

    ''' <summary>
    ''' Fits y ≈ 1 / (1 + exp(-(a_0·x_0 + … + a_{k-1}·x_{k-1} + a_k))) (each row of x one sample) by
    ''' differential evolution within [mina, maxa]. a gets the parameters, minCost the sum of
    ''' squares, loops the generations run.
    ''' </summary>
    Public Sub nlinFitSigmoid(ByRef x(,) As Double, ByRef y() As Double, ByRef a() As Double, ByRef maxa() As Double, ByRef mina() As Double,
                              ByVal nbird As Integer, ByRef loops As Integer, ByRef minCost As Double)
        Dim m As Integer = x.GetLength(0), k As Integer = x.GetLength(1), xx(,) As Double = x, yy() As Double = y
        Dim cost As Func(Of Double(), Double) = Function(p)
                                                    Dim e As Double = 0
                                                    For i As Integer = 0 To m - 1
                                                        Dim s As Double = p(k)
                                                        For j As Integer = 0 To k - 1
                                                            s += p(j) * xx(i, j)
                                                        Next
                                                        e += (yy(i) - 1 / (1 + Math.Exp(-s))) ^ 2
                                                    Next
                                                    Return e
                                                End Function
        Dim it As Integer
        minCost = H2DE(cost, a, mina, maxa, nbird, loops, minCost, it)
        loops = it
    End Sub

    ''' <summary>3D line through the points: B the centroid, A the unit direction of largest spread.</summary>
    Public Sub Line3Fit(ByRef x(,) As Double, ByRef y(,) As Double, ByRef z(,) As Double, ByRef A(,) As Double, ByRef B(,) As Double)
        Dim p()() As Double = {H2Flat(x), H2Flat(y), H2Flat(z)}
        Dim n As Integer = p(0).Length
        ReDim A(0, 2), B(0, 2)
        For k As Integer = 0 To 2
            For i As Integer = 0 To n - 1
                B(0, k) += p(k)(i) / n
            Next
        Next
        Dim S(2, 2) As Double
        For a1 As Integer = 0 To 2
            For b1 As Integer = 0 To 2
                For i As Integer = 0 To n - 1
                    S(a1, b1) += (p(a1)(i) - B(0, a1)) * (p(b1)(i) - B(0, b1))
                Next
            Next
        Next
        Dim vals() As Double = Nothing, vecs(,) As Double = Nothing
        H2Eig(S, vals, vecs)
        Dim big As Integer = 0
        For k As Integer = 1 To 2
            If Math.Abs(vecs(k, 0)) > Math.Abs(vecs(big, 0)) Then big = k
        Next
        Dim sg As Double = If(vecs(big, 0) < 0, -1, 1)
        For k As Integer = 0 To 2
            A(0, k) = sg * vecs(k, 0)
        Next
    End Sub

    Private Shared Function H2Line(ByRef x() As Double, ByRef y() As Double, ByVal sel As Func(Of Double, Boolean), ByRef k As Double, ByRef b As Double) As Double
        Dim n As Integer = 0, sx, sy, sxx, sxy As Double
        For i As Integer = 0 To x.Length - 1
            If sel(x(i)) Then n += 1 : sx += x(i) : sy += y(i) : sxx += x(i) * x(i) : sxy += x(i) * y(i)
        Next
        Dim d As Double = n * sxx - sx * sx
        If n < 2 OrElse Math.Abs(d) < 1.0E-300 Then Return Double.NaN
        k = (n * sxy - sx * sy) / d : b = (sy - k * sx) / n
        Dim e As Double = 0
        For i As Integer = 0 To x.Length - 1
            If sel(x(i)) Then e += (y(i) - k * x(i) - b) ^ 2
        Next
        Return e
    End Function

    ''' <summary>
    ''' Two lines split at a break x_b tried at N+1 even steps over [minX, maxX]: points with
    ''' x ≤ x_b on line 1, the rest on line 2, each by least squares (line 1 fixed to
    ''' p1·x + p2 when isFix). Out1 = [k1, b1], Out2 = [k2, b2], Out3 = the lines' crossing
    ''' (or the break point when parallel), outValue = the least sum of squares.
    ''' </summary>
    Public Sub FitTwoLines(ByRef x() As Double, ByRef y() As Double, ByVal isFix As Boolean, ByVal p1 As Double, ByVal p2 As Double, ByVal minX As Double, ByVal maxX As Double, ByVal N As Integer,
                           ByRef Out1(,) As Double, ByRef Out2(,) As Double, ByRef Out3(,) As Double, ByRef outValue As Double)
        outValue = Double.NaN
        ReDim Out1(0, 1), Out2(0, 1), Out3(0, 1)
        For s As Integer = 0 To N
            Dim xb As Double = minX + (maxX - minX) * s / N
            Dim k1 As Double = p1, b1 As Double = p2, k2, b2, e1 As Double
            If isFix Then
                e1 = 0
                For i As Integer = 0 To x.Length - 1
                    If x(i) <= xb Then e1 += (y(i) - p1 * x(i) - p2) ^ 2
                Next
            Else
                e1 = H2Line(x, y, Function(v) v <= xb, k1, b1)
            End If
            Dim e As Double = e1 + H2Line(x, y, Function(v) v > xb, k2, b2)
            If Not Double.IsNaN(e) AndAlso (Double.IsNaN(outValue) OrElse e < outValue) Then
                outValue = e
                Out1(0, 0) = k1 : Out1(0, 1) = b1 : Out2(0, 0) = k2 : Out2(0, 1) = b2
                Out3(0, 0) = If(k1 = k2, xb, (b2 - b1) / (k1 - k2))
                Out3(0, 1) = k1 * Out3(0, 0) + b1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Finds y in x(start … end): the first place where every element is within tol, else the
    ''' place of least squared difference. indexBegin is 0-based, indexEnd the 1-based last index.
    ''' </summary>
    Public Sub DataMatch(ByRef x() As Double, ByRef y() As Double, ByVal startIndex As Integer, ByVal endIndex As Integer, ByRef indexBegin As Integer, ByRef indexEnd As Integer, ByVal tol As Double)
        Dim best As Double = Double.PositiveInfinity
        indexBegin = startIndex
        For i As Integer = startIndex To Math.Min(endIndex, x.Length - y.Length)
            Dim e As Double = 0, within As Boolean = True
            For k As Integer = 0 To y.Length - 1
                Dim d As Double = x(i + k) - y(k)
                e += d * d
                If Math.Abs(d) > tol Then within = False
            Next
            If within Then indexBegin = i : Exit For
            If e < best Then best = e : indexBegin = i
        Next
        indexEnd = indexBegin + y.Length
    End Sub

    ''' <summary>C = |a - b| / |b| element by element (|a - b| where b is 0); maxErr the largest, meanErr the mean.</summary>
    Public Sub GetRelativeError(ByRef a(,) As Double, ByRef b(,) As Double, ByRef C(,) As Double, ByRef maxErr As Double, ByRef meanErr As Double)
        Dim r As Integer = a.GetLength(0), c1 As Integer = a.GetLength(1)
        ReDim C(r - 1, c1 - 1)
        maxErr = 0 : meanErr = 0
        For i As Integer = 0 To r - 1
            For j As Integer = 0 To c1 - 1
                Dim d As Double = Math.Abs(a(i, j) - b(i, j))
                C(i, j) = If(b(i, j) = 0, d, d / Math.Abs(b(i, j)))
                maxErr = Math.Max(maxErr, C(i, j))
                meanErr += C(i, j) / a.Length
            Next
        Next
    End Sub
#End Region

#Region "linear programs (MathLib lineProg_*)"
    ''' <summary>
    ''' Maximises c·x subject to A·x = b (rows 0…m), x ≥ 0, x_j ≤ up(j) unless noUp(j), x_j whole
    ''' where isInt(j). Returns 0 at an optimum (x, best), -1 when infeasible, 1 when unbounded.
    ''' </summary>
    Private Shared Function H2LinProg(ByRef c() As Double, ByRef A(,) As Double, ByRef b() As Double, ByVal isInt() As Boolean, ByRef noUp() As Boolean, ByRef up() As Double,
                                      ByVal m As Integer, ByVal n As Integer, ByRef x() As Double, ByRef best As Double) As Integer
        Dim h As IntPtr = ModuleFun2.lineProg_CreateSolver()
        Dim tp(n) As Byte, ids(n) As Integer, row(n) As Double
        For j As Integer = 0 To n
            ids(j) = j
            If isInt IsNot Nothing AndAlso isInt(j) Then tp(j) = LineProgVar_E.Integer_E
        Next
        ModuleFun2.lineProg_SetVarCount(h, tp(0), n + 1)
        For i As Integer = 0 To m
            For j As Integer = 0 To n
                row(j) = A(i, j)
            Next
            ModuleFun2.lineProg_AddConstraint(h, ids(0), row(0), n + 1, LineProgEquation_E.Equal_E, b(i))
        Next
        For j As Integer = 0 To n
            If Not noUp(j) Then ModuleFun2.lineProg_AddConstraint(h, ids(j), 1.0, 1, LineProgEquation_E.LessEqual_E, up(j))
        Next
        For j As Integer = 0 To n
            row(j) = c(j)
        Next
        ModuleFun2.lineProg_SetMaxExpress(h, ids(0), row(0), n + 1)
        Dim r As LineProgResType_E = ModuleFun2.lineProg_Solve(h)
        Dim ret As Integer = -1
        If r = LineProgResType_E.BestSolution_E Then
            ReDim x(n)
            ModuleFun2.lineProg_GetVar(h, x(0))
            best = ModuleFun2.lineProg_GetMaxValue(h)
            ret = 0
        ElseIf r = LineProgResType_E.NoBoundary_E Then
            ret = 1
        End If
        api_FreeHandle(h)
        Return ret
    End Function

    ''' <summary>
    ''' The continuous program of FormNumber.LineProg in equality form (slacks included): maximise
    ''' c·x, A·x = b, x ≥ 0, x_j ≤ up(j) where not noUp(j). pos (the slack basis) is not needed by
    ''' the solver. Returns 0 with x and best, -1 infeasible, 1 unbounded.
    ''' </summary>
    Public Function LinProgReg(ByRef c() As Double, ByRef A(,) As Double, ByRef b() As Double, ByRef x() As Double, ByRef noUp() As Boolean, ByRef up() As Double,
                               ByRef pos() As Integer, ByRef best As Double, ByVal m As Integer, ByVal n As Integer) As Integer
        Return H2LinProg(c, A, b, Nothing, noUp, up, m, n, x, best)
    End Function

    ''' <summary>As LinProgReg with x_j whole where isInt(j); an optimum below the given best counts as no solution.</summary>
    Public Function LinProgRegInt(ByRef c() As Double, ByRef A(,) As Double, ByRef b() As Double, ByRef x() As Double, ByRef isInt() As Boolean, ByRef noUp() As Boolean, ByRef up() As Double,
                                  ByRef pos() As Integer, ByRef best As Double, ByVal m As Integer, ByVal n As Integer) As Integer
        Dim floor As Double = best, xx() As Double = Nothing
        Dim r As Integer = H2LinProg(c, A, b, isInt, noUp, up, m, n, xx, best)
        If r = 0 AndAlso best < floor Then Return -1
        If r = 0 Then x = xx
        Return r
    End Function

    ''' <summary>Least-cost assignment on the square cost matrix C: arr gets the 0/1 assignment, the least total cost is returned.</summary>
    Public Function LinProgAssign(ByRef C(,) As Double, ByRef arr(,) As Double) As Double
        Dim n As Integer = C.GetLength(0), nv As Integer = n * n - 1
        Dim A(2 * n - 1, nv) As Double, b(2 * n - 1) As Double, cc(nv) As Double, noUp(nv) As Boolean, up(nv) As Double
        For i As Integer = 0 To n - 1
            b(i) = 1 : b(n + i) = 1
            For j As Integer = 0 To n - 1
                A(i, i * n + j) = 1
                A(n + j, i * n + j) = 1
                cc(i * n + j) = -C(i, j)
                noUp(i * n + j) = True
            Next
        Next
        Dim x() As Double = Nothing, best As Double
        If H2LinProg(cc, A, b, Nothing, noUp, up, 2 * n - 1, nv, x, best) <> 0 Then Return Double.NaN
        ReDim arr(n - 1, n - 1)
        For i As Integer = 0 To n - 1
            For j As Integer = 0 To n - 1
                arr(i, j) = Math.Round(x(i * n + j))
            Next
        Next
        Return -best
    End Function
#End Region

#Region "data and grids"
    ''' <summary>Each element replaced by the mean (type 0) or the median (other types) of its (2n+1)×(2n+1) neighbourhood.</summary>
    Public Function SmoothData(ByRef K(,) As Double, ByVal n As Integer, ByVal type As Integer) As Double(,)
        Dim r As Integer = K.GetLength(0), c As Integer = K.GetLength(1)
        Dim y(r - 1, c - 1) As Double, win As New List(Of Double)
        For i As Integer = 0 To r - 1
            For j As Integer = 0 To c - 1
                win.Clear()
                For a As Integer = Math.Max(0, i - n) To Math.Min(r - 1, i + n)
                    For b As Integer = Math.Max(0, j - n) To Math.Min(c - 1, j + n)
                        win.Add(K(a, b))
                    Next
                Next
                If type = 0 Then
                    y(i, j) = win.Average()
                Else
                    win.Sort()
                    y(i, j) = If(win.Count Mod 2 = 1, win(win.Count \ 2), (win(win.Count \ 2 - 1) + win(win.Count \ 2)) / 2)
                End If
            Next
        Next
        Return y
    End Function

    ''' <summary>The distinct elements of K (row by row, first appearance kept) as one row.</summary>
    Public Sub RemoveRepeat(ByRef K(,) As Double, ByRef y(,) As Double)
        Dim seen As New HashSet(Of Double), l As New List(Of Double)
        For Each v As Double In H2Flat(K)
            If seen.Add(v) Then l.Add(v)
        Next
        ReDim y(0, l.Count - 1)
        For i As Integer = 0 To l.Count - 1
            y(0, i) = l(i)
        Next
    End Sub

    ''' <summary>The rows of K whose value in column col has not appeared in an earlier row.</summary>
    Public Sub RemoveRepeatByCol(ByRef K(,) As Double, ByRef y(,) As Double, ByVal col As Integer)
        Dim seen As New HashSet(Of Double), rows As New List(Of Integer), c As Integer = K.GetLength(1)
        For i As Integer = 0 To K.GetLength(0) - 1
            If seen.Add(K(i, col)) Then rows.Add(i)
        Next
        ReDim y(rows.Count - 1, c - 1)
        For i As Integer = 0 To rows.Count - 1
            For j As Integer = 0 To c - 1
                y(i, j) = K(rows(i), j)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Fractional year of a date and time: y + (day of year - 1 + (h + f/60 + s/3600)/24) / days
    ''' in the year. Month or day 0 stands for the first.
    ''' </summary>
    Public Function GetTimeNumber(ByVal y As Double, ByVal m As Double, ByVal d As Double, ByVal h As Double, ByVal f As Double, ByVal s As Double) As Double
        Dim yy As Integer = CInt(y), mm As Integer = Math.Max(1, CInt(m)), dd As Integer = Math.Max(1, CInt(d))
        Dim doy As Integer = New DateTime(yy, mm, dd).DayOfYear
        Return y + (doy - 1 + (h + f / 60 + s / 3600) / 24) / If(DateTime.IsLeapYear(yy), 366, 365)
    End Function

    ''' <summary>True when year, month (0-12) and day (0 to the month's length) are whole and the hour (0-24), minute and second (0-60) are in range.</summary>
    Public Function GetTimeNumberIsOK(ByVal y As Double, ByVal m As Double, ByVal d As Double, ByVal h As Double, ByVal f As Double, ByVal s As Double) As Boolean
        If y <> Math.Floor(y) Or m <> Math.Floor(m) Or d <> Math.Floor(d) Then Return False
        If y < 1 Or y > 9999 Or m < 0 Or m > 12 Or d < 0 Then Return False
        If d > DateTime.DaysInMonth(CInt(y), Math.Max(1, CInt(m))) Then Return False
        Return h >= 0 And h <= 24 And f >= 0 And f <= 60 And s >= 0 And s <= 60
    End Function

    ''' <summary>
    ''' Skyline size of an FEM stiffness matrix: K holds one element per row (its node numbers,
    ''' counted from nodeStart), nodeSum nodes with nd degrees of freedom each; a node number
    ''' outside the range throws.
    ''' </summary>
    Public Function GetSparseSize(ByRef K(,) As Double, ByVal nodeSum As Integer, ByVal nodeStart As Integer, ByVal nd As Integer) As Double
        Dim low(nodeSum - 1) As Integer
        For i As Integer = 0 To nodeSum - 1
            low(i) = i
        Next
        For e As Integer = 0 To K.GetLength(0) - 1
            Dim mn As Integer = Integer.MaxValue
            For j As Integer = 0 To K.GetLength(1) - 1
                mn = Math.Min(mn, CInt(K(e, j)) - nodeStart)
            Next
            For j As Integer = 0 To K.GetLength(1) - 1
                Dim nI As Integer = CInt(K(e, j)) - nodeStart
                low(nI) = Math.Min(low(nI), mn)
            Next
        Next
        Dim size As Double = 0
        For i As Integer = 0 To nodeSum - 1
            For d As Integer = 0 To nd - 1
                size += i * nd + d - low(i) * nd + 1
            Next
        Next
        Return size
    End Function

    ''' <summary>
    ''' Skyline size from each row's first stored column (1-based, row by row in K): the sum of
    ''' row - first + 1. False when a value is not a whole number from 1 to its row number.
    ''' </summary>
    Public Function GetSparseSize(ByRef K(,) As Double, ByRef size As Double) As Boolean
        Dim f() As Double = H2Flat(K)
        size = 0
        For i As Integer = 0 To f.Length - 1
            If f(i) <> Math.Floor(f(i)) Or f(i) < 1 Or f(i) > i + 1 Then Return False
            size += i + 2 - f(i)
        Next
        Return True
    End Function

    ''' <summary>
    ''' Chaos game of an iterated function system. Each row of A is one affine map: 6 columns
    ''' [a b c d e f] for x' = a·x + b·y + e, y' = c·x + d·y + f, or 12 columns (a 3×3 matrix by
    ''' rows, then the shift). P holds the cumulative probabilities. Point i applies loops random
    ''' maps to point i - 1, starting at xyz(0, ·).
    ''' </summary>
    Public Sub FractalIFS(ByRef A(,) As Double, ByRef P() As Double, ByVal loops As Integer, ByRef xyz(,) As Double)
        Dim dimN As Integer = xyz.GetLength(1), cols As Integer = A.GetLength(1)
        Dim cur(dimN - 1) As Double, nx(dimN - 1) As Double
        For k As Integer = 0 To dimN - 1
            cur(k) = xyz(0, k)
        Next
        For i As Integer = 1 To xyz.GetLength(0) - 1
            For l As Integer = 1 To Math.Max(1, loops)
                Dim u As Double = H2Rnd.NextDouble * P(P.Length - 1), r As Integer = 0
                Do While r < P.Length - 1 AndAlso u > P(r)
                    r += 1
                Loop
                For k As Integer = 0 To dimN - 1
                    nx(k) = A(r, dimN * dimN + k)
                    For j As Integer = 0 To dimN - 1
                        nx(k) += A(r, k * dimN + j) * cur(j)
                    Next
                Next
                Array.Copy(nx, cur, dimN)
            Next
            For k As Integer = 0 To dimN - 1
                xyz(i, k) = cur(k)
            Next
        Next
    End Sub

    ''' <summary>
    ''' A surface of Fm×Fn hills over [x, x+w]×[y, y+h], sampled Fm_Split×Fn_Split times per hill:
    ''' xi, yi the grid, zi the heights. Each hill sits in the middle of its cell with half-widths
    ''' zoomk times half the cell; at normalised distance r its height is exp(-k·r²) (type 1),
    ''' max(0, 1 - r^k) (type 2) or cos(π·r/2)^k inside r &lt; 1 (type 3).
    ''' </summary>
    Public Sub GetPeak(ByVal x As Double, ByVal y As Double, ByVal w As Double, ByVal h As Double, ByVal zoomk As Double, ByVal k As Double,
                       ByVal Fm As Integer, ByVal Fn As Integer, ByVal Fm_Split As Integer, ByVal Fn_Split As Integer,
                       ByRef xi(,) As Double, ByRef yi(,) As Double, ByRef zi(,) As Double, ByVal type As Integer)
        Dim cols As Integer = Fm * Fm_Split, rows As Integer = Fn * Fn_Split
        ReDim xi(rows, cols), yi(rows, cols), zi(rows, cols)
        Dim rx As Double = zoomk * w / (2 * Fm), ry As Double = zoomk * h / (2 * Fn)
        For r As Integer = 0 To rows
            For c As Integer = 0 To cols
                xi(r, c) = x + w * c / cols : yi(r, c) = y + h * r / rows
                For i As Integer = 0 To Fm - 1
                    For j As Integer = 0 To Fn - 1
                        Dim dx As Double = (xi(r, c) - (x + (i + 0.5) * w / Fm)) / rx, dy As Double = (yi(r, c) - (y + (j + 0.5) * h / Fn)) / ry
                        Dim d As Double = Math.Sqrt(dx * dx + dy * dy)
                        Select Case type
                            Case 1 : zi(r, c) += Math.Exp(-k * d * d)
                            Case 2 : zi(r, c) += Math.Max(0, 1 - d ^ k)
                            Case Else : If d < 1 Then zi(r, c) += Math.Cos(Math.PI * d / 2) ^ k
                        End Select
                    Next
                Next
            Next
        Next
    End Sub
#End Region

#Region "images"
    ''' <summary>Hue (degrees), saturation and value (0-1) of each pixel, one row per image row.</summary>
    Public Sub ImageToHSV(ByRef img As Bitmap, ByRef h(,) As Double, ByRef s(,) As Double, ByRef v(,) As Double)
        ReDim h(img.Height - 1, img.Width - 1), s(img.Height - 1, img.Width - 1), v(img.Height - 1, img.Width - 1)
        For y As Integer = 0 To img.Height - 1
            For x As Integer = 0 To img.Width - 1
                Dim c As Color = img.GetPixel(x, y)
                Dim mx As Integer = Math.Max(c.R, Math.Max(c.G, c.B)), mn As Integer = Math.Min(c.R, Math.Min(c.G, c.B))
                h(y, x) = c.GetHue()
                s(y, x) = If(mx = 0, 0, (mx - mn) / mx)
                v(y, x) = mx / 255
            Next
        Next
    End Sub

    ''' <summary>
    ''' Text art of img on cols×rows cells: a cell darker than the threshold (128 for drawn text,
    ''' else the picture's mean) shows a fill character, the others a space character, each taken
    ''' in turn along the row (the arrays hold the characters in reverse order).
    ''' </summary>
    Public Function MapToString(ByRef img As Bitmap, ByVal cols As Integer, ByVal rows As Integer, ByRef space() As String, ByRef fill() As String, ByVal isText As Boolean) As String
        cols = Math.Max(1, cols) : rows = Math.Max(1, rows)
        Dim g(rows - 1, cols - 1) As Double, mean As Double = 0
        For r As Integer = 0 To rows - 1
            For c As Integer = 0 To cols - 1
                Dim x0 As Integer = c * img.Width \ cols, x1 As Integer = Math.Max(x0 + 1, (c + 1) * img.Width \ cols)
                Dim y0 As Integer = r * img.Height \ rows, y1 As Integer = Math.Max(y0 + 1, (r + 1) * img.Height \ rows)
                Dim sx As Integer = Math.Max(1, (x1 - x0) \ 4), sy As Integer = Math.Max(1, (y1 - y0) \ 4), n As Integer = 0
                For y As Integer = y0 To Math.Min(y1, img.Height) - 1 Step sy
                    For x As Integer = x0 To Math.Min(x1, img.Width) - 1 Step sx
                        Dim p As Color = img.GetPixel(x, y)
                        g(r, c) += 0.299 * p.R + 0.587 * p.G + 0.114 * p.B : n += 1
                    Next
                Next
                If n > 0 Then g(r, c) /= n
                mean += g(r, c) / g.Length
            Next
        Next
        Dim th As Double = If(isText, 128, mean)
        Dim sb As New Text.StringBuilder
        For r As Integer = 0 To rows - 1
            If r > 0 Then sb.Append(vbCrLf)
            For c As Integer = 0 To cols - 1
                Dim a() As String = If(g(r, c) < th, fill, space)
                sb.Append(a(a.Length - 1 - c Mod a.Length))
            Next
        Next
        Return sb.ToString
    End Function
#End Region

#Region "SE3 (vectors [φ, ρ]: rotation first, as ClassSE3.Log)"
    Private Shared Function H2Hat(ByVal a As Double, ByVal b As Double, ByVal c As Double) As Double(,)
        Return New Double(,) {{0, -c, b}, {c, 0, -a}, {-b, a, 0}}
    End Function

    Private Shared Function H2Add(ByVal a(,) As Double, ByVal b(,) As Double, ByVal f As Double) As Double(,)
        Dim r(,) As Double = CType(a.Clone, Double(,))
        For i As Integer = 0 To a.GetLength(0) - 1
            For j As Integer = 0 To a.GetLength(1) - 1
                r(i, j) += f * b(i, j)
            Next
        Next
        Return r
    End Function

    ''' <summary>Places the 3×3 block b at (r0, c0) of m.</summary>
    Private Shared Sub H2Put(ByRef m(,) As Double, ByVal b(,) As Double, ByVal r0 As Integer, ByVal c0 As Integer)
        For i As Integer = 0 To 2
            For j As Integer = 0 To 2
                m(r0 + i, c0 + j) = b(i, j)
            Next
        Next
    End Sub

    Private Function H2Log(ByRef T(,) As Double) As Double()
        Dim R(2, 2) As Double, phi() As Double = Nothing, J(,) As Double = Nothing
        For i As Integer = 0 To 2
            For k As Integer = 0 To 2
                R(i, k) = T(i, k)
            Next
        Next
        SLAM_R_To_AngleAxis(R, phi)
        SLAM_SO3_invJL(phi, J)
        Dim v(5) As Double
        For i As Integer = 0 To 2
            v(i) = phi(i)
            v(3 + i) = J(i, 0) * T(0, 3) + J(i, 1) * T(1, 3) + J(i, 2) * T(2, 3)
        Next
        Return v
    End Function

    Public Sub SLAM_SE3_Vector_To_T(ByVal v() As Double, ByRef T(,) As Double)
        Dim R(,) As Double = Nothing, J(,) As Double = Nothing, phi() As Double = {v(0), v(1), v(2)}
        SLAM_AngleAxis_To_R(phi, R)
        SLAM_SO3_JacobiLeft(phi, J)
        ReDim T(3, 3)
        H2Put(T, R, 0, 0)
        For i As Integer = 0 To 2
            T(i, 3) = J(i, 0) * v(3) + J(i, 1) * v(4) + J(i, 2) * v(5)
        Next
        T(3, 3) = 1
    End Sub

    Public Sub SLAM_SE3_T_To_Vector(ByRef T(,) As Double, ByRef v() As Double)
        v = H2Log(T)
    End Sub

    Public Sub SLAM_SE3_GetR(ByRef T(,) As Double, ByRef R(,) As Double)
        ReDim R(2, 2)
        For i As Integer = 0 To 2
            For k As Integer = 0 To 2
                R(i, k) = T(i, k)
            Next
        Next
    End Sub
    Public Sub SLAM_SE3_GetR(ByVal v() As Double, ByRef R(,) As Double)
        SLAM_AngleAxis_To_R(New Double() {v(0), v(1), v(2)}, R)
    End Sub

    Public Sub SLAM_SE3_GetT(ByRef T(,) As Double, ByRef t1() As Double)
        ReDim t1(2)
        For i As Integer = 0 To 2
            t1(i) = T(i, 3)
        Next
    End Sub
    Public Sub SLAM_SE3_GetT(ByVal v() As Double, ByRef t1() As Double)
        Dim T(,) As Double = Nothing
        SLAM_SE3_Vector_To_T(v, T)
        SLAM_SE3_GetT(T, t1)
    End Sub

    ''' <summary>Adjoint [[R, 0], [t^·R, R]].</summary>
    Public Sub SLAM_SE3_Adj(ByRef T(,) As Double, ByRef r(,) As Double)
        Dim R3(,) As Double = Nothing
        SLAM_SE3_GetR(T, R3)
        ReDim r(5, 5)
        H2Put(r, R3, 0, 0) : H2Put(r, R3, 3, 3)
        H2Put(r, MatMul(H2Hat(T(0, 3), T(1, 3), T(2, 3)), R3), 3, 0)
    End Sub
    Public Sub SLAM_SE3_Adj(ByVal v() As Double, ByRef r(,) As Double)
        Dim T(,) As Double = Nothing
        SLAM_SE3_Vector_To_T(v, T)
        SLAM_SE3_Adj(T, r)
    End Sub

    ''' <summary>4×4 hat [[φ^, ρ], [0, 0]].</summary>
    Public Sub SLAM_SE3_AntiSym(ByVal v() As Double, ByRef r(,) As Double)
        ReDim r(3, 3)
        H2Put(r, H2Hat(v(0), v(1), v(2)), 0, 0)
        r(0, 3) = v(3) : r(1, 3) = v(4) : r(2, 3) = v(5)
    End Sub
    Public Sub SLAM_SE3_AntiSym(ByRef T(,) As Double, ByRef r(,) As Double)
        SLAM_SE3_AntiSym(H2Log(T), r)
    End Sub

    ''' <summary>6×6 curly hat [[φ^, 0], [ρ^, φ^]].</summary>
    Public Sub SLAM_SE3_AntiSym2(ByVal v() As Double, ByRef r(,) As Double)
        ReDim r(5, 5)
        Dim P(,) As Double = H2Hat(v(0), v(1), v(2))
        H2Put(r, P, 0, 0) : H2Put(r, P, 3, 3)
        H2Put(r, H2Hat(v(3), v(4), v(5)), 3, 0)
    End Sub
    Public Sub SLAM_SE3_AntiSym2(ByRef T(,) As Double, ByRef r(,) As Double)
        SLAM_SE3_AntiSym2(H2Log(T), r)
    End Sub

    ''' <summary>The Q block of the SE3 left Jacobian (Barfoot's formula).</summary>
    Public Sub SLAM_SE3_QL(ByVal v() As Double, ByRef r(,) As Double)
        Dim th As Double = Math.Sqrt(v(0) * v(0) + v(1) * v(1) + v(2) * v(2))
        Dim P(,) As Double = H2Hat(v(0), v(1), v(2)), Rh(,) As Double = H2Hat(v(3), v(4), v(5))
        Dim PR(,) As Double = MatMul(P, Rh), RP(,) As Double = MatMul(Rh, P), PRP(,) As Double = MatMul(PR, P)
        Dim PPR(,) As Double = MatMul(P, PR), RPP(,) As Double = MatMul(RP, P)
        Dim c1, c2, c3 As Double
        If th < 0.0001 Then
            c1 = 1.0 / 6 : c2 = 1.0 / 24 : c3 = 1.0 / 120
        Else
            c1 = (th - Math.Sin(th)) / th ^ 3
            c2 = (th * th + 2 * Math.Cos(th) - 2) / (2 * th ^ 4)
            c3 = (2 * th - 3 * Math.Sin(th) + th * Math.Cos(th)) / (2 * th ^ 5)
        End If
        Dim Z(2, 2) As Double
        r = H2Add(Z, Rh, 0.5)
        r = H2Add(r, H2Add(H2Add(PR, RP, 1), PRP, 1), c1)
        r = H2Add(r, H2Add(H2Add(PPR, RPP, 1), PRP, -3), c2)
        r = H2Add(r, H2Add(MatMul(PRP, P), MatMul(P, PRP), 1), c3)
    End Sub
    Public Sub SLAM_SE3_QL(ByRef T(,) As Double, ByRef r(,) As Double)
        SLAM_SE3_QL(H2Log(T), r)
    End Sub

    Private Shared Function H2Neg(ByVal v() As Double) As Double()
        Return v.Select(Function(a) -a).ToArray
    End Function

    Public Sub SLAM_SE3_Qr(ByVal v() As Double, ByRef r(,) As Double)
        SLAM_SE3_QL(H2Neg(v), r)
    End Sub
    Public Sub SLAM_SE3_Qr(ByRef T(,) As Double, ByRef r(,) As Double)
        SLAM_SE3_Qr(H2Log(T), r)
    End Sub

    ''' <summary>SE3 left Jacobian [[J, 0], [Q, J]].</summary>
    Public Sub SLAM_SE3_JL(ByVal v() As Double, ByRef r(,) As Double)
        Dim J(,) As Double = Nothing, Q(,) As Double = Nothing
        SLAM_SO3_JacobiLeft(New Double() {v(0), v(1), v(2)}, J)
        SLAM_SE3_QL(v, Q)
        ReDim r(5, 5)
        H2Put(r, J, 0, 0) : H2Put(r, J, 3, 3) : H2Put(r, Q, 3, 0)
    End Sub
    Public Sub SLAM_SE3_JL(ByRef T(,) As Double, ByRef r(,) As Double)
        SLAM_SE3_JL(H2Log(T), r)
    End Sub

    ''' <summary>SE3 right Jacobian, the left one at -ξ.</summary>
    Public Sub SLAM_SE3_Jr(ByVal v() As Double, ByRef r(,) As Double)
        SLAM_SE3_JL(H2Neg(v), r)
    End Sub
    Public Sub SLAM_SE3_Jr(ByRef T(,) As Double, ByRef r(,) As Double)
        SLAM_SE3_Jr(H2Log(T), r)
    End Sub

    ''' <summary>Inverse left Jacobian [[J⁻¹, 0], [-J⁻¹·Q·J⁻¹, J⁻¹]].</summary>
    Public Sub SLAM_SE3_InvJL(ByVal v() As Double, ByRef r(,) As Double)
        Dim Ji(,) As Double = Nothing, Q(,) As Double = Nothing
        SLAM_SO3_invJL(New Double() {v(0), v(1), v(2)}, Ji)
        SLAM_SE3_QL(v, Q)
        ReDim r(5, 5)
        H2Put(r, Ji, 0, 0) : H2Put(r, Ji, 3, 3)
        Dim Z(2, 2) As Double
        H2Put(r, H2Add(Z, MatMul(MatMul(Ji, Q), Ji), -1), 3, 0)
    End Sub
    Public Sub SLAM_SE3_InvJL(ByRef T(,) As Double, ByRef r(,) As Double)
        SLAM_SE3_InvJL(H2Log(T), r)
    End Sub

    ''' <summary>For p = [ε, η]: the 4×6 p⊙ = [[-ε^, η·I], [0, 0]], so that ξ^·p = p⊙·ξ.</summary>
    Public Sub SLAM_SE3_PAntiSym(ByVal p() As Double, ByRef r(,) As Double)
        ReDim r(3, 5)
        Dim Z(2, 2) As Double
        H2Put(r, H2Add(Z, H2Hat(p(0), p(1), p(2)), -1), 0, 0)
        r(0, 3) = p(3) : r(1, 4) = p(3) : r(2, 5) = p(3)
    End Sub

    ''' <summary>For p = [ε, η]: the 6×4 p⊚ = [[-ε^, 0], [0, ε]], so that pᵀ·ξ^·q = ξᵀ·(p⊚·q).</summary>
    Public Sub SLAM_SE3_PAntiSym2(ByVal p() As Double, ByRef r(,) As Double)
        ReDim r(5, 3)
        Dim Z(2, 2) As Double
        H2Put(r, H2Add(Z, H2Hat(p(0), p(1), p(2)), -1), 0, 0)
        r(3, 3) = p(0) : r(4, 3) = p(1) : r(5, 3) = p(2)
    End Sub

    ''' <summary>Each row of poses is [R by rows, t]; result row = the pose moved by (R, t): [R·Rp, R·tp + t].</summary>
    Public Sub SLAM_PoseTransform(ByRef poses(,) As Double, ByRef result(,) As Double, ByRef R(,) As Double, ByRef t() As Double)
        Dim n As Integer = poses.GetLength(0)
        ReDim result(n - 1, 11)
        For k As Integer = 0 To n - 1
            For i As Integer = 0 To 2
                For j As Integer = 0 To 2
                    For q As Integer = 0 To 2
                        result(k, i * 3 + j) += R(i, q) * poses(k, q * 3 + j)
                    Next
                Next
                result(k, 9 + i) = t(i)
                For q As Integer = 0 To 2
                    result(k, 9 + i) += R(i, q) * poses(k, 9 + q)
                Next
            Next
        Next
    End Sub

    ''' <summary>A random rotation (uniform quaternion); for v &gt; 0 a 4×4 transform with a translation uniform in [-v, v].</summary>
    Public Function SLAM_RandMatrix(ByVal v As Integer) As Double(,)
        Dim q(3) As Double, R(,) As Double = Nothing
        For i As Integer = 0 To 3
            q(i) = Math.Sqrt(-2 * Math.Log(1 - H2Rnd.NextDouble)) * Math.Cos(2 * Math.PI * H2Rnd.NextDouble)
        Next
        NormVector(q, q)
        SLAM_Quaternion_To_R(q, R)
        If v <= 0 Then Return R
        Dim T(3, 3) As Double
        H2Put(T, R, 0, 0)
        For i As Integer = 0 To 2
            T(i, 3) = (2 * H2Rnd.NextDouble - 1) * v
        Next
        T(3, 3) = 1
        Return T
    End Function

    ''' <summary>R = R1·Exp(t·Log(R1ᵀ·R2)).</summary>
    Public Sub SLAM_InterpolationR(ByRef R1(,) As Double, ByRef R2(,) As Double, ByVal t As Double, ByRef r(,) As Double)
        Dim d(,) As Double = MatMul(Transpose3(R1), R2), v() As Double = Nothing, E(,) As Double = Nothing
        SLAM_R_To_AngleAxis(d, v)
        SLAM_AngleAxis_To_R(v.Select(Function(a) a * t).ToArray, E)
        r = MatMul(R1, E)
    End Sub

    ''' <summary>
    ''' Between two 4×4 transforms: mode 1 on SE3, T1·Exp(t·Log(T1⁻¹·T2)); mode 0 the rotation as
    ''' in SLAM_InterpolationR and the translation linearly.
    ''' </summary>
    Public Sub SLAM_InterpolationT(ByRef T1(,) As Double, ByRef T2(,) As Double, ByVal t As Double, ByRef r(,) As Double, ByVal mode As Byte)
        If mode = 1 Then
            Dim inv(3, 3) As Double
            For i As Integer = 0 To 2
                For j As Integer = 0 To 2
                    inv(i, j) = T1(j, i)
                    inv(i, 3) -= T1(j, i) * T1(j, 3)
                Next
            Next
            inv(3, 3) = 1
            Dim E(,) As Double = Nothing
            SLAM_SE3_Vector_To_T(H2Log(MatMul(inv, T2)).Select(Function(a) a * t).ToArray, E)
            r = MatMul(T1, E)
        Else
            Dim R1(,) As Double = Nothing, R2(,) As Double = Nothing, Rm(,) As Double = Nothing
            SLAM_SE3_GetR(T1, R1) : SLAM_SE3_GetR(T2, R2)
            SLAM_InterpolationR(R1, R2, t, Rm)
            ReDim r(3, 3)
            H2Put(r, Rm, 0, 0)
            For i As Integer = 0 To 2
                r(i, 3) = T1(i, 3) + t * (T2(i, 3) - T1(i, 3))
            Next
            r(3, 3) = 1
        End If
    End Sub

    Private Shared Function H2Det3(ByRef r(,) As Double) As Double
        Return r(0, 0) * (r(1, 1) * r(2, 2) - r(1, 2) * r(2, 1)) - r(0, 1) * (r(1, 0) * r(2, 2) - r(1, 2) * r(2, 0)) + r(0, 2) * (r(1, 0) * r(2, 1) - r(1, 1) * r(2, 0))
    End Function

    ''' <summary>
    ''' R, t from the essential matrix E = t^·R (x1 ~ R·x0 + t): E = U·diag(σ1, σ2, 0)·Vᵀ by the
    ''' eigen-decomposition of EᵀE, R = U·W·Vᵀ or U·Wᵀ·Vᵀ, t = ±u3. isSvd projects E onto the
    ''' essential matrices first (equal singular values), which leaves U and V, and so R and t, as
    ''' they are. With the matched image points p0, p1 (rows of 2 or 3 values) and the cameras K0,
    ''' K1 the pair that puts the most points in front of both cameras is chosen (returns 1);
    ''' without points the two rotations come back as (R, T) and (R1, T1) (returns 2). 0 when E
    ''' has rank below 2.
    ''' </summary>
    Public Function SLAM_GetRTFromEssentialMatrix(ByRef E(,) As Double, ByRef R(,) As Double, ByRef T(,) As Double, ByRef R1(,) As Double, ByRef T1(,) As Double,
                                                  ByRef p0(,) As Double, ByRef p1(,) As Double, ByRef K0(,) As Double, ByRef K1(,) As Double, ByVal isSvd As Boolean) As Integer
        Dim vals() As Double = Nothing, V(,) As Double = Nothing
        H2Eig(MatMul(Transpose3(E), E), vals, V)
        If vals(1) <= 1.0E-20 * Math.Max(vals(0), 1.0E-300) Then Return 0
        If H2Det3(V) < 0 Then
            For i As Integer = 0 To 2
                V(i, 2) = -V(i, 2)
            Next
        End If
        Dim U(2, 2) As Double
        For k As Integer = 0 To 1
            Dim s As Double = Math.Sqrt(vals(k))
            For i As Integer = 0 To 2
                U(i, k) = (E(i, 0) * V(0, k) + E(i, 1) * V(1, k) + E(i, 2) * V(2, k)) / s
            Next
        Next
        U(0, 2) = U(1, 0) * U(2, 1) - U(2, 0) * U(1, 1)
        U(1, 2) = U(2, 0) * U(0, 1) - U(0, 0) * U(2, 1)
        U(2, 2) = U(0, 0) * U(1, 1) - U(1, 0) * U(0, 1)
        Dim W(,) As Double = {{0, -1, 0}, {1, 0, 0}, {0, 0, 1}}
        Dim Vt(,) As Double = Transpose3(V)
        Dim Rs()(,) As Double = {MatMul(MatMul(U, W), Vt), MatMul(MatMul(U, Transpose3(W)), Vt)}
        Dim u3() As Double = {U(0, 2), U(1, 2), U(2, 2)}
        ReDim R(2, 2), T(2, 0), R1(2, 2), T1(2, 0)
        If p0 Is Nothing OrElse p1 Is Nothing OrElse p0.GetLength(0) = 0 Then
            R = Rs(0) : R1 = Rs(1)
            For i As Integer = 0 To 2
                T(i, 0) = u3(i) : T1(i, 0) = -u3(i)
            Next
            Return 2
        End If
        Dim x0(,) As Double = H2NormPoints(p0, K0), x1(,) As Double = H2NormPoints(p1, K1)
        Dim bestN As Integer = -1
        For Each Rc As Double(,) In Rs
            For Each sg As Integer In {1, -1}
                Dim nIn As Integer = 0
                For k As Integer = 0 To x0.GetLength(0) - 1
                    Dim A(2, 1) As Double, b(2) As Double
                    For i As Integer = 0 To 2
                        A(i, 0) = Rc(i, 0) * x0(k, 0) + Rc(i, 1) * x0(k, 1) + Rc(i, 2) * x0(k, 2)
                        A(i, 1) = -x1(k, i)
                        b(i) = -sg * u3(i)
                    Next
                    Dim s() As Double = H2LS(A, b)
                    If s IsNot Nothing AndAlso s(0) > 0 AndAlso s(1) > 0 Then nIn += 1
                Next
                If nIn > bestN Then
                    bestN = nIn : R = Rc
                    For i As Integer = 0 To 2
                        T(i, 0) = sg * u3(i)
                    Next
                End If
            Next
        Next
        Return 1
    End Function

    ''' <summary>Image points (rows of 2 or 3 values) to normalised camera rays K⁻¹·[u, v, 1].</summary>
    Private Function H2NormPoints(ByRef p(,) As Double, ByRef Kc(,) As Double) As Double(,)
        Dim n As Integer = p.GetLength(0)
        Dim r(n - 1, 2) As Double
        For k As Integer = 0 To n - 1
            Dim b() As Double = {p(k, 0), p(k, 1), If(p.GetLength(1) > 2, p(k, 2), 1)}
            Dim x() As Double = H2LS(Kc, b)
            For i As Integer = 0 To 2
                r(k, i) = If(x Is Nothing, b(i), x(i))
            Next
        Next
        Return r
    End Function

    ''' <summary>
    ''' Iterative closest point: finds R, t and (when isScale) s with target ≈ s·R·source + t,
    ''' starting from the values given. Each round pairs every source point with its nearest target
    ''' point, drops pairs farther than maxDist2 (a squared distance) or than medianFactor² times
    ''' the median squared distance, and solves the pairs in closed form (Horn's quaternion); it
    ''' stops after iterN rounds or when the mean distance changes by less than stopError.
    ''' </summary>
    Public Sub PointCloud_ICP(ByRef target(,) As Double, ByRef source(,) As Double, ByVal iterN As Integer, ByVal maxDist2 As Double, ByVal medianFactor As Double,
                              ByVal stopError As Double, ByVal isScale As Boolean, ByRef R(,) As Double, ByRef t() As Double, ByRef s As Double)
        Dim nt As Integer = target.GetLength(0), ns As Integer = source.GetLength(0), lastErr As Double = Double.PositiveInfinity
        For it As Integer = 1 To iterN
            Dim pair(ns - 1) As Integer, d2(ns - 1) As Double
            For k As Integer = 0 To ns - 1
                Dim q(2) As Double
                For i As Integer = 0 To 2
                    q(i) = s * (R(i, 0) * source(k, 0) + R(i, 1) * source(k, 1) + R(i, 2) * source(k, 2)) + t(i)
                Next
                d2(k) = Double.PositiveInfinity
                For j As Integer = 0 To nt - 1
                    Dim dd As Double = (q(0) - target(j, 0)) ^ 2 + (q(1) - target(j, 1)) ^ 2 + (q(2) - target(j, 2)) ^ 2
                    If dd < d2(k) Then d2(k) = dd : pair(k) = j
                Next
            Next
            Dim sorted() As Double = CType(d2.Clone, Double())
            Array.Sort(sorted)
            Dim lim As Double = Math.Min(maxDist2, If(medianFactor > 0, medianFactor * medianFactor * sorted(ns \ 2), Double.PositiveInfinity))
            Dim use As New List(Of Integer), err As Double = 0
            For k As Integer = 0 To ns - 1
                If d2(k) <= lim Then use.Add(k) : err += Math.Sqrt(d2(k))
            Next
            If use.Count < 3 Then Exit For
            err /= use.Count
            Dim mq(2), mp(2) As Double
            For Each k As Integer In use
                For i As Integer = 0 To 2
                    mq(i) += source(k, i) / use.Count : mp(i) += target(pair(k), i) / use.Count
                Next
            Next
            Dim S3(2, 2) As Double, sq As Double = 0
            For Each k As Integer In use
                For a As Integer = 0 To 2
                    sq += (source(k, a) - mq(a)) ^ 2
                    For b As Integer = 0 To 2
                        S3(a, b) += (source(k, a) - mq(a)) * (target(pair(k), b) - mp(b))
                    Next
                Next
            Next
            Dim N(,) As Double = {
                {S3(0, 0) + S3(1, 1) + S3(2, 2), S3(1, 2) - S3(2, 1), S3(2, 0) - S3(0, 2), S3(0, 1) - S3(1, 0)},
                {S3(1, 2) - S3(2, 1), S3(0, 0) - S3(1, 1) - S3(2, 2), S3(0, 1) + S3(1, 0), S3(2, 0) + S3(0, 2)},
                {S3(2, 0) - S3(0, 2), S3(0, 1) + S3(1, 0), -S3(0, 0) + S3(1, 1) - S3(2, 2), S3(1, 2) + S3(2, 1)},
                {S3(0, 1) - S3(1, 0), S3(2, 0) + S3(0, 2), S3(1, 2) + S3(2, 1), -S3(0, 0) - S3(1, 1) + S3(2, 2)}}
            Dim vals() As Double = Nothing, vecs(,) As Double = Nothing
            H2Eig(N, vals, vecs)
            Dim qv() As Double = {vecs(0, 0), vecs(1, 0), vecs(2, 0), vecs(3, 0)}
            SLAM_Quaternion_To_R(qv, R)
            If isScale AndAlso sq > 0 Then
                Dim num As Double = 0
                For Each k As Integer In use
                    For i As Integer = 0 To 2
                        Dim rq As Double = 0
                        For j As Integer = 0 To 2
                            rq += R(i, j) * (source(k, j) - mq(j))
                        Next
                        num += (target(pair(k), i) - mp(i)) * rq
                    Next
                Next
                s = num / sq
            End If
            ReDim t(2)
            For i As Integer = 0 To 2
                t(i) = mp(i) - s * (R(i, 0) * mq(0) + R(i, 1) * mq(1) + R(i, 2) * mq(2))
            Next
            If Math.Abs(lastErr - err) < stopError Then Exit For
            lastErr = err
        Next
    End Sub
#End Region

#Region "objects, files, network"
    ''' <summary>A matrix from an object: a 2-D or 1-D numeric array (1-D as one row), a Matrix or a list of numbers. False when it is none.</summary>
    Public Function ObjToMatrix(ByVal obj As Object, ByRef k(,) As Double) As Boolean
        If TypeOf obj Is Matrix Then obj = CType(obj, Matrix).K1
        Try
            If TypeOf obj Is Array AndAlso CType(obj, Array).Rank = 2 Then
                Dim a As Array = CType(obj, Array)
                ReDim k(a.GetLength(0) - 1, a.GetLength(1) - 1)
                For i As Integer = 0 To a.GetLength(0) - 1
                    For j As Integer = 0 To a.GetLength(1) - 1
                        k(i, j) = CDbl(a.GetValue(i, j))
                    Next
                Next
                Return True
            End If
            If TypeOf obj Is IEnumerable AndAlso Not TypeOf obj Is String Then
                Dim l As New List(Of Double)
                For Each v As Object In CType(obj, IEnumerable)
                    l.Add(CDbl(v))
                Next
                If l.Count = 0 Then Return False
                ReDim k(0, l.Count - 1)
                For j As Integer = 0 To l.Count - 1
                    k(0, j) = l(j)
                Next
                Return True
            End If
        Catch ex As InvalidCastException
        End Try
        Return False
    End Function

    ''' <summary>Strings from an object: a table (DataTable or 2-D array) gives one comma-joined string per row, a list one string per item.</summary>
    Public Function ObjToSymVector(ByVal obj As Object, ByRef s() As String) As Boolean
        Dim l As New List(Of String)
        If TypeOf obj Is DataTable Then
            For Each r As DataRow In CType(obj, DataTable).Rows
                l.Add(String.Join(",", r.ItemArray.Select(Function(v) If(v Is DBNull.Value, "", v.ToString))))
            Next
        ElseIf TypeOf obj Is Array AndAlso CType(obj, Array).Rank = 2 Then
            Dim a As Array = CType(obj, Array)
            For i As Integer = 0 To a.GetLength(0) - 1
                Dim row As New List(Of String)
                For j As Integer = 0 To a.GetLength(1) - 1
                    row.Add(CStr(a.GetValue(i, j)))
                Next
                l.Add(String.Join(",", row))
            Next
        ElseIf TypeOf obj Is IEnumerable AndAlso Not TypeOf obj Is String Then
            For Each v As Object In CType(obj, IEnumerable)
                l.Add(If(v Is Nothing, "", v.ToString))
            Next
        ElseIf obj IsNot Nothing Then
            l.Add(obj.ToString)
        Else
            Return False
        End If
        s = l.ToArray
        Return True
    End Function

    Public Sub ArryToSym(ByRef s() As String, ByVal sym As ClassSym)
        sym.ArryValue = New ArrayList(s)
    End Sub

    ''' <summary>The type's name, then its public properties, fields, events and methods, one a line.</summary>
    Public Function GetObjInfo(ByVal t As Type) As String
        Dim l As New List(Of String) From {t.FullName}
        Const F As Reflection.BindingFlags = Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static
        For Each p As Reflection.PropertyInfo In t.GetProperties(F)
            l.Add("property " & p.Name & " : " & p.PropertyType.Name)
        Next
        For Each f1 As Reflection.FieldInfo In t.GetFields(F)
            l.Add("field " & f1.Name & " : " & f1.FieldType.Name)
        Next
        For Each e As Reflection.EventInfo In t.GetEvents(F)
            l.Add("event " & e.Name)
        Next
        For Each m As Reflection.MethodInfo In t.GetMethods(F)
            If m.IsSpecialName Then Continue For
            l.Add("method " & m.Name & "(" & String.Join(", ", m.GetParameters.Select(Function(a) a.ParameterType.Name & " " & a.Name)) & ") : " & m.ReturnType.Name)
        Next
        Return String.Join(vbCrLf, l)
    End Function

    ''' <summary>Shows the types of an assembly file and their members in a tree window; False when the file is no .NET assembly.</summary>
    Public Function ReflectionNET(ByVal file As String) As Boolean
        Dim asm As Reflection.Assembly
        Try
            asm = Reflection.Assembly.LoadFile(IO.Path.GetFullPath(file))
        Catch ex As BadImageFormatException
            Return False
        Catch ex As IO.FileLoadException
            Return False
        End Try
        Dim types() As Type
        Try
            types = asm.GetTypes()
        Catch ex As Reflection.ReflectionTypeLoadException
            types = ex.Types.Where(Function(a) a IsNot Nothing).ToArray
        End Try
        H2ShowTypes(asm.FullName, types)
        Return True
    End Function

    ''' <summary>Shows the members of one object's type (name is the variable's name) in a tree window.</summary>
    Public Function ReflectionNET(ByVal t As Type, ByVal name As String) As Boolean
        H2ShowTypes(name & " : " & t.FullName, {t})
        Return True
    End Function

    Private Sub H2ShowTypes(ByVal title As String, ByVal types() As Type)
        Dim f As New Form With {.Text = title, .Width = 600, .Height = 500}
        Dim tv As New TreeView With {.Dock = DockStyle.Fill}
        For Each t As Type In types.OrderBy(Function(a) a.FullName)
            Dim nd As TreeNode = tv.Nodes.Add(t.FullName)
            For Each line As String In GetObjInfo(t).Split({vbCrLf}, StringSplitOptions.None).Skip(1)
                nd.Nodes.Add(line)
            Next
        Next
        f.Controls.Add(tv)
        f.Show()
    End Sub

    ''' <summary>
    ''' Pings each host (timeout in ms, size bytes of data): addr gets the answering address (or the
    ''' host), ok "1" or "0", info the status and round-trip time or the reason of the failure.
    ''' </summary>
    Public Sub PingFun(ByRef hosts() As String, ByVal timeout As Integer, ByVal size As Integer, ByVal addr As ArrayList, ByVal ok As ArrayList, ByVal info As ArrayList)
        For Each host As String In hosts
            Using p As New Net.NetworkInformation.Ping
                Try
                    Dim r As Net.NetworkInformation.PingReply = p.Send(host, Math.Max(1, timeout), New Byte(size - 1) {})
                    addr.Add(If(r.Address Is Nothing, host, r.Address.ToString))
                    ok.Add(If(r.Status = Net.NetworkInformation.IPStatus.Success, "1", "0"))
                    info.Add(r.Status.ToString & "," & r.RoundtripTime.ToString & "ms")
                Catch ex As Exception When TypeOf ex Is Net.NetworkInformation.PingException Or TypeOf ex Is Net.Sockets.SocketException Or TypeOf ex Is ArgumentException
                    addr.Add(host) : ok.Add("0")
                    info.Add(If(ex.InnerException Is Nothing, ex.Message, ex.InnerException.Message))
                End Try
            End Using
        Next
    End Sub

    ''' <summary>
    ''' Stand-in for the outside archiver that the command names (its path is not used): compress
    ''' packs the file or directory src into the zip archive rar; otherwise the archive rar is
    ''' unpacked into the folder src (the archive's folder when src is empty). False on failure.
    ''' </summary>
    Public Function WinRAR(ByVal path As String, ByVal src As String, ByVal rar As String, ByVal isCompress As Boolean) As Boolean
        Try
            If isCompress Then
                Dim files As New List(Of String), root As String
                If IO.Directory.Exists(src) Then
                    root = IO.Path.GetDirectoryName(IO.Path.GetFullPath(src).TrimEnd(IO.Path.DirectorySeparatorChar))
                    files.AddRange(IO.Directory.GetFiles(src, "*", IO.SearchOption.AllDirectories))
                ElseIf IO.File.Exists(src) Then
                    root = IO.Path.GetDirectoryName(IO.Path.GetFullPath(src))
                    files.Add(src)
                Else
                    Return False
                End If
                Using fs As IO.FileStream = IO.File.Create(rar), z As New IO.Compression.ZipArchive(fs, IO.Compression.ZipArchiveMode.Create)
                    For Each f As String In files
                        Dim name As String = IO.Path.GetFullPath(f).Substring(root.Length).TrimStart(IO.Path.DirectorySeparatorChar).Replace("\", "/")
                        Using es As IO.Stream = z.CreateEntry(name).Open(), fi As IO.FileStream = IO.File.OpenRead(f)
                            fi.CopyTo(es)
                        End Using
                    Next
                End Using
            Else
                Dim dst As String = If(src = "", IO.Path.GetDirectoryName(IO.Path.GetFullPath(rar)), src)
                Using fs As IO.FileStream = IO.File.OpenRead(rar), z As New IO.Compression.ZipArchive(fs, IO.Compression.ZipArchiveMode.Read)
                    For Each e As IO.Compression.ZipArchiveEntry In z.Entries
                        Dim f As String = IO.Path.Combine(dst, e.FullName.Replace("/", IO.Path.DirectorySeparatorChar))
                        If e.Name = "" Then IO.Directory.CreateDirectory(f) : Continue For
                        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(f))
                        Using es As IO.Stream = e.Open(), fo As IO.FileStream = IO.File.Create(f)
                            es.CopyTo(fo)
                        End Using
                    Next
                End Using
            End If
        Catch ex As Exception When TypeOf ex Is IO.IOException Or TypeOf ex Is UnauthorizedAccessException Or TypeOf ex Is IO.InvalidDataException
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Stand-in for the maker's dictionary compression engine (depth, tryKeyMaxCount and
    ''' limitKeyLength are its search limits and are not used): the file is compressed with gzip
    ''' (mode 0) and deflate (mode 1) as CompressFileOld writes them and the smaller is kept when
    ''' its size ratio is at most limitSize; otherwise savef gets a plain copy. limitSize returns
    ''' the ratio reached; the result tells the mode (for DeCompressFile) and the sizes.
    ''' </summary>
    Public Function FileBestCompress(ByVal oldf As String, ByVal savef As String, ByVal depth As Integer, ByVal tryKeyMaxCount As Integer, ByRef limitSize As Double, ByVal limitKeyLength As Integer) As String
        Dim src() As Byte = IO.File.ReadAllBytes(oldf), best() As Byte = Nothing, bestMode As Integer = -1
        For mode As Integer = 0 To 1
            Dim ms As New IO.MemoryStream
            Using z As IO.Stream = CompressStream(ms, mode, True)
                z.Write(src, 0, src.Length)
            End Using
            Dim b() As Byte = ms.ToArray
            If best Is Nothing OrElse b.Length < best.Length Then best = b : bestMode = mode
        Next
        Dim ratio As Double = If(src.Length = 0, 1, best.Length / src.Length)
        If ratio <= limitSize Then
            IO.File.WriteAllBytes(savef, best)
            limitSize = ratio
            Return "mode=" & bestMode.ToString & If(bestMode = 0, " gzip", " deflate") & "," & src.Length.ToString & "," & best.Length.ToString
        End If
        IO.File.WriteAllBytes(savef, src)
        limitSize = 1
        Return "copy," & src.Length.ToString & "," & src.Length.ToString
    End Function
#End Region
End Class
