''' <summary>
''' ClassMatrix members behind the helper commands: t-tests and normal intervals, exponential
''' smoothing forecasts, SO3/SE3 and quaternion conversions, LLT/LDLT solves and file compression.
''' The distribution quantiles come from MathLib (math_InverseBeta, math_invErf,
''' math_InverseRUpperIncompleteGamma).
''' </summary>
Partial Public Class ClassMatrix

#Region "statistics"
    Private Shared Function Flat(ByRef x(,) As Double) As Double()
        Dim r(x.Length - 1) As Double, n As Integer = 0
        For i As Integer = 0 To x.GetLength(0) - 1
            For j As Integer = 0 To x.GetLength(1) - 1
                r(n) = x(i, j) : n += 1
            Next
        Next
        Return r
    End Function

    Private Shared Sub MeanVar(ByRef x() As Double, ByRef mean As Double, ByRef var As Double)
        mean = 0 : var = 0
        For Each v In x
            mean += v
        Next
        mean /= x.Length
        For Each v In x
            var += (v - mean) * (v - mean)
        Next
        var /= (x.Length - 1)
    End Sub

    ''' <summary>Two-sided critical value of Student's t at significance a with nu degrees of freedom.</summary>
    Private Shared Function TCrit(ByVal a As Double, ByVal nu As Double) As Double
        Dim x As Double = math_InverseBeta(a, nu / 2, 0.5)
        Return Math.Sqrt(nu * (1 - x) / x)
    End Function

    ''' <summary>Lower-tail quantile p of the normal distribution.</summary>
    Private Shared Function NormQ(ByVal p As Double) As Double
        Return Math.Sqrt(2) * math_invErf(2 * p - 1)
    End Function

    ''' <summary>Lower-tail quantile p of chi-square with nu degrees of freedom.</summary>
    Private Shared Function Chi2Q(ByVal p As Double, ByVal nu As Double) As Double
        Return 2 * math_InverseRUpperIncompleteGamma(nu / 2, 1 - p)
    End Function

    ''' <summary>Lower-tail quantile p of F(d1, d2).</summary>
    Private Shared Function FQ(ByVal p As Double, ByVal d1 As Double, ByVal d2 As Double) As Double
        Dim x As Double = math_InverseBeta(p, d1 / 2, d2 / 2)
        Return d2 * x / (d1 * (1 - x))
    End Function

    ''' <summary>One-sample t-test of mean mu at significance a: 1 when the mean is accepted, else 0.</summary>
    Public Function TestT1(ByRef x(,) As Double, ByVal mu As Double, ByVal a As Double) As Double
        Dim d() As Double = Flat(x), m, v As Double
        MeanVar(d, m, v)
        Dim t As Double = (m - mu) / Math.Sqrt(v / d.Length)
        Return If(Math.Abs(t) < TCrit(a, d.Length - 1), 1, 0)
    End Function

    ''' <summary>
    ''' Two-sample t-test (pooled variance) at significance a: a 1×2 result, 1 or 0 for equal means
    ''' accepted, and the t statistic.
    ''' </summary>
    Public Function TestT2(ByRef x(,) As Double, ByRef y(,) As Double, ByVal a As Double) As Double(,)
        Dim d1() As Double = Flat(x), d2() As Double = Flat(y)
        Dim m1, v1, m2, v2 As Double
        MeanVar(d1, m1, v1) : MeanVar(d2, m2, v2)
        Dim nu As Integer = d1.Length + d2.Length - 2
        Dim sp As Double = ((d1.Length - 1) * v1 + (d2.Length - 1) * v2) / nu
        Dim t As Double = (m1 - m2) / Math.Sqrt(sp * (1.0 / d1.Length + 1.0 / d2.Length))
        Dim r(0, 1) As Double
        r(0, 0) = If(Math.Abs(t) < TCrit(a, nu), 1, 0)
        r(0, 1) = t
        Return r
    End Function

    Private Shared Function Pearson(ByRef x() As Double, ByRef y() As Double) As Double
        Dim mx, my, vx, vy, c As Double
        MeanVar(x, mx, vx) : MeanVar(y, my, vy)
        For i As Integer = 0 To x.Length - 1
            c += (x(i) - mx) * (y(i) - my)
        Next
        Return c / (x.Length - 1) / Math.Sqrt(vx * vy)
    End Function

    Private Shared Function CorrTest(ByVal r As Double, ByVal n As Integer, ByVal a As Double) As Double
        If Math.Abs(r) >= 1 Then Return 1
        Dim t As Double = r * Math.Sqrt((n - 2) / (1 - r * r))
        Return If(Math.Abs(t) > TCrit(a, n - 2), 1, 0)
    End Function

    ''' <summary>Pearson correlation t-test at significance a: 1 when the correlation is significant, else 0.</summary>
    Public Function TestTR(ByRef x(,) As Double, ByRef y(,) As Double, ByVal a As Double) As Double
        Dim d1() As Double = Flat(x), d2() As Double = Flat(y)
        Return CorrTest(Pearson(d1, d2), d1.Length, a)
    End Function

    Private Shared Function Ranks(ByRef x() As Double) As Double()
        Dim idx(x.Length - 1) As Integer
        For i As Integer = 0 To idx.Length - 1
            idx(i) = i
        Next
        Dim key() As Double = CType(x.Clone, Double())
        Array.Sort(key, idx)
        Dim r(x.Length - 1) As Double
        Dim s As Integer = 0
        While s < key.Length
            Dim e As Integer = s
            While e + 1 < key.Length AndAlso key(e + 1) = key(s)
                e += 1
            End While
            For k As Integer = s To e
                r(idx(k)) = (s + e) / 2.0 + 1
            Next
            s = e + 1
        End While
        Return r
    End Function

    ''' <summary>Spearman rank correlation t-test at significance a: 1 when significant, else 0.</summary>
    Public Function TestTS(ByRef x(,) As Double, ByRef y(,) As Double, ByVal a As Double) As Double
        Dim d1() As Double = Ranks(Flat(x)), d2() As Double = Ranks(Flat(y))
        Return CorrTest(Pearson(d1, d2), d1.Length, a)
    End Function

    ''' <summary>
    ''' Interval of the mean at confidence a into k (1×2). isKnown: sigma is the known standard
    ''' deviation (normal quantile), else the sample's (t quantile). Returns the standard deviation used.
    ''' </summary>
    Public Function NormalIntervalAvg(ByRef x(,) As Double, ByVal a As Double, ByVal sigma As Double, ByVal isKnown As Boolean, ByRef k(,) As Double) As Double
        Dim d() As Double = Flat(x), m, v As Double
        MeanVar(d, m, v)
        Dim s As Double = If(isKnown, sigma, Math.Sqrt(v))
        Dim q As Double = If(isKnown, NormQ(1 - (1 - a) / 2), TCrit(1 - a, d.Length - 1))
        Dim h As Double = q * s / Math.Sqrt(d.Length)
        ReDim k(0, 1)
        k(0, 0) = m - h : k(0, 1) = m + h
        Return s
    End Function

    ''' <summary>Interval of the standard deviation at confidence a into k (1×2); returns the sample standard deviation.</summary>
    Public Function NormalIntervalStd(ByRef x(,) As Double, ByVal a As Double, ByRef k(,) As Double) As Double
        Dim d() As Double = Flat(x), m, v As Double
        MeanVar(d, m, v)
        Dim nu As Integer = d.Length - 1
        ReDim k(0, 1)
        k(0, 0) = Math.Sqrt(nu * v / Chi2Q(1 - (1 - a) / 2, nu))
        k(0, 1) = Math.Sqrt(nu * v / Chi2Q((1 - a) / 2, nu))
        Return Math.Sqrt(v)
    End Function

    ''' <summary>
    ''' Interval of the difference of two means at confidence a into k (1×2). type 1: known standard
    ''' deviations sx, sy; 2: paired samples; 4: equal unknown variances (pooled). Returns the
    ''' standard error of the difference.
    ''' </summary>
    Public Function NormalIntervalAvg2(ByRef x(,) As Double, ByRef y(,) As Double, ByVal a As Double, ByVal sx As Double, ByVal sy As Double, ByVal type As Integer, ByRef k(,) As Double) As Double
        Dim d1() As Double = Flat(x), d2() As Double = Flat(y)
        Dim m1, v1, m2, v2, se, q As Double
        ReDim k(0, 1)
        If type = 2 Then
            Dim n As Integer = Math.Min(d1.Length, d2.Length)
            Dim dd(n - 1) As Double
            For i As Integer = 0 To n - 1
                dd(i) = d1(i) - d2(i)
            Next
            MeanVar(dd, m1, v1)
            m2 = 0
            se = Math.Sqrt(v1 / n) : q = TCrit(1 - a, n - 1)
        Else
            MeanVar(d1, m1, v1) : MeanVar(d2, m2, v2)
            If type = 1 Then
                se = Math.Sqrt(sx * sx / d1.Length + sy * sy / d2.Length) : q = NormQ(1 - (1 - a) / 2)
            Else
                Dim nu As Integer = d1.Length + d2.Length - 2
                Dim sp As Double = ((d1.Length - 1) * v1 + (d2.Length - 1) * v2) / nu
                se = Math.Sqrt(sp * (1.0 / d1.Length + 1.0 / d2.Length)) : q = TCrit(1 - a, nu)
            End If
        End If
        k(0, 0) = m1 - m2 - q * se : k(0, 1) = m1 - m2 + q * se
        Return se
    End Function

    ''' <summary>Interval of the variance ratio σx²/σy² at confidence a into k (1×2); False when a variance is 0.</summary>
    Public Function NormalIntervalStd2(ByRef x(,) As Double, ByRef y(,) As Double, ByVal a As Double, ByRef k(,) As Double) As Boolean
        Dim d1() As Double = Flat(x), d2() As Double = Flat(y)
        If d1.Length < 2 Or d2.Length < 2 Then Return False
        Dim m1, v1, m2, v2 As Double
        MeanVar(d1, m1, v1) : MeanVar(d2, m2, v2)
        If v1 = 0 Or v2 = 0 Then Return False
        Dim r As Double = v1 / v2
        ReDim k(0, 1)
        k(0, 0) = r / FQ(1 - (1 - a) / 2, d1.Length - 1, d2.Length - 1)
        k(0, 1) = r / FQ((1 - a) / 2, d1.Length - 1, d2.Length - 1)
        Return True
    End Function
#End Region

#Region "exponential smoothing"
    ' xx holds the data in its first n slots and receives the forecasts after them; xy receives
    ' the one-step-ahead forecast of every slot.

    ''' <summary>Simple smoothing with factor alpha, starting from s0.</summary>
    Public Sub DataForecastExpSmooth1(ByRef xx() As Double, ByRef xy() As Double, ByVal s0 As Double, ByVal alpha As Double, ByVal n As Integer)
        Dim s As Double = s0
        For t As Integer = 0 To xx.Length - 1
            xy(t) = s
            If t >= n Then xx(t) = s Else s = alpha * xx(t) + (1 - alpha) * s
        Next
    End Sub

    ''' <summary>Holt's linear smoothing from level l0 with factor alpha and trend b0 with factor beta (each initial value before its factor, as the callers pass them).</summary>
    Public Sub DataForecastExpSmooth2(ByRef xx() As Double, ByRef xy() As Double, ByVal l0 As Double, ByVal alpha As Double, ByVal b0 As Double, ByVal beta As Double, ByVal n As Integer)
        Dim l As Double = l0, b As Double = b0
        For t As Integer = 0 To xx.Length - 1
            xy(t) = l + b
            If t >= n Then
                xx(t) = l + b * (t - n + 1)
                xy(t) = xx(t)
            Else
                Dim ln As Double = alpha * xx(t) + (1 - alpha) * (l + b)
                b = beta * (ln - l) + (1 - beta) * b
                l = ln
            End If
        Next
    End Sub

    Private Sub HoltWinters(ByRef xx() As Double, ByRef xy() As Double, ByVal l0 As Double, ByVal alpha As Double, ByVal b0 As Double, ByVal beta As Double, ByVal s0 As Double, ByVal gamma As Double, ByVal period As Integer, ByVal n As Integer, ByVal isMul As Boolean)
        Dim l As Double = l0, b As Double = b0
        Dim s(period - 1) As Double
        For i As Integer = 0 To period - 1
            s(i) = s0
        Next
        For t As Integer = 0 To xx.Length - 1
            Dim si As Double = s(t Mod period)
            If t >= n Then
                Dim h As Integer = t - n + 1
                xx(t) = If(isMul, (l + b * h) * si, l + b * h + si)
                xy(t) = xx(t)
            Else
                xy(t) = If(isMul, (l + b) * si, l + b + si)
                Dim ln As Double
                If isMul Then
                    ln = alpha * xx(t) / si + (1 - alpha) * (l + b)
                    s(t Mod period) = gamma * xx(t) / ln + (1 - gamma) * si
                Else
                    ln = alpha * (xx(t) - si) + (1 - alpha) * (l + b)
                    s(t Mod period) = gamma * (xx(t) - ln) + (1 - gamma) * si
                End If
                b = beta * (ln - l) + (1 - beta) * b
                l = ln
            End If
        Next
    End Sub

    ''' <summary>Additive Holt-Winters: alpha level, beta trend, gamma season; initial level l0, trend b0, season s0.</summary>
    Public Sub DataForecastExpSmooth_Add(ByRef xx() As Double, ByRef xy() As Double, ByVal l0 As Double, ByVal alpha As Double, ByVal b0 As Double, ByVal beta As Double, ByVal s0 As Double, ByVal gamma As Double, ByVal period As Integer, ByVal n As Integer)
        HoltWinters(xx, xy, l0, alpha, b0, beta, s0, gamma, period, n, False)
    End Sub

    ''' <summary>Multiplicative Holt-Winters, same parameters as the additive form.</summary>
    Public Sub DataForecastExpSmooth_Mul(ByRef xx() As Double, ByRef xy() As Double, ByVal l0 As Double, ByVal alpha As Double, ByVal b0 As Double, ByVal beta As Double, ByVal s0 As Double, ByVal gamma As Double, ByVal period As Integer, ByVal n As Integer)
        HoltWinters(xx, xy, l0, alpha, b0, beta, s0, gamma, period, n, True)
    End Sub
#End Region

#Region "SO3 / SE3"
    Public Function Copy1DTo2D(ByRef v() As Double) As Double(,)
        Dim r(v.Length - 1, 0) As Double
        For i As Integer = 0 To v.Length - 1
            r(i, 0) = v(i)
        Next
        Return r
    End Function

    ''' <summary>y = x / |x| (x and y may be the same array).</summary>
    Public Sub NormVector(ByRef x() As Double, ByRef y() As Double)
        Dim s As Double = 0
        For Each v In x
            s += v * v
        Next
        s = Math.Sqrt(s)
        If y Is Nothing OrElse y.Length <> x.Length Then ReDim y(x.Length - 1)
        For i As Integer = 0 To x.Length - 1
            y(i) = If(s = 0, x(i), x(i) / s)
        Next
    End Sub

    Public Sub SLAM_AntiSymmetricMatrix(ByVal v() As Double, ByRef r(,) As Double)
        ReDim r(2, 2)
        r(0, 1) = -v(2) : r(0, 2) = v(1)
        r(1, 0) = v(2) : r(1, 2) = -v(0)
        r(2, 0) = -v(1) : r(2, 1) = v(0)
    End Sub

    ''' <summary>Rodrigues: rotation vector (axis × angle) to R.</summary>
    Public Sub SLAM_AngleAxis_To_R(ByVal v() As Double, ByRef r(,) As Double)
        Dim th As Double = Math.Sqrt(v(0) * v(0) + v(1) * v(1) + v(2) * v(2))
        ReDim r(2, 2)
        Dim K(,) As Double = Nothing
        SLAM_AntiSymmetricMatrix(v, K)
        Dim a, b As Double
        If th < 0.00000001 Then
            a = 1 - th * th / 6 : b = 0.5 - th * th / 24
        Else
            a = Math.Sin(th) / th : b = (1 - Math.Cos(th)) / (th * th)
        End If
        Dim K2(,) As Double = MatMul(K, K)
        For i As Integer = 0 To 2
            For j As Integer = 0 To 2
                r(i, j) = If(i = j, 1, 0) + a * K(i, j) + b * K2(i, j)
            Next
        Next
    End Sub

    ''' <summary>R to rotation vector (axis × angle, angle in [0, π]).</summary>
    Public Sub SLAM_R_To_AngleAxis(ByRef r(,) As Double, ByRef v() As Double)
        Dim q(3) As Double
        SLAM_R_To_Quaternion(r, q)
        SLAM_Quaternion_To_AngleAxis(q, v)
    End Sub

    ''' <summary>R to the unit quaternion [w, x, y, z] with w ≥ 0.</summary>
    Public Sub SLAM_R_To_Quaternion(ByRef r(,) As Double, ByRef q() As Double)
        ReDim q(3)
        Dim tr As Double = r(0, 0) + r(1, 1) + r(2, 2)
        If tr > 0 Then
            Dim s As Double = Math.Sqrt(tr + 1) * 2
            q(0) = s / 4 : q(1) = (r(2, 1) - r(1, 2)) / s : q(2) = (r(0, 2) - r(2, 0)) / s : q(3) = (r(1, 0) - r(0, 1)) / s
        ElseIf r(0, 0) > r(1, 1) And r(0, 0) > r(2, 2) Then
            Dim s As Double = Math.Sqrt(1 + r(0, 0) - r(1, 1) - r(2, 2)) * 2
            q(0) = (r(2, 1) - r(1, 2)) / s : q(1) = s / 4 : q(2) = (r(0, 1) + r(1, 0)) / s : q(3) = (r(0, 2) + r(2, 0)) / s
        ElseIf r(1, 1) > r(2, 2) Then
            Dim s As Double = Math.Sqrt(1 + r(1, 1) - r(0, 0) - r(2, 2)) * 2
            q(0) = (r(0, 2) - r(2, 0)) / s : q(1) = (r(0, 1) + r(1, 0)) / s : q(2) = s / 4 : q(3) = (r(1, 2) + r(2, 1)) / s
        Else
            Dim s As Double = Math.Sqrt(1 + r(2, 2) - r(0, 0) - r(1, 1)) * 2
            q(0) = (r(1, 0) - r(0, 1)) / s : q(1) = (r(0, 2) + r(2, 0)) / s : q(2) = (r(1, 2) + r(2, 1)) / s : q(3) = s / 4
        End If
        If q(0) < 0 Then
            For i As Integer = 0 To 3
                q(i) = -q(i)
            Next
        End If
    End Sub

    ''' <summary>Unit quaternion [w, x, y, z] to R.</summary>
    Public Sub SLAM_Quaternion_To_R(ByRef q() As Double, ByRef r(,) As Double)
        Dim w As Double = q(0), x As Double = q(1), y As Double = q(2), z As Double = q(3)
        ReDim r(2, 2)
        r(0, 0) = 1 - 2 * (y * y + z * z) : r(0, 1) = 2 * (x * y - w * z) : r(0, 2) = 2 * (x * z + w * y)
        r(1, 0) = 2 * (x * y + w * z) : r(1, 1) = 1 - 2 * (x * x + z * z) : r(1, 2) = 2 * (y * z - w * x)
        r(2, 0) = 2 * (x * z - w * y) : r(2, 1) = 2 * (y * z + w * x) : r(2, 2) = 1 - 2 * (x * x + y * y)
    End Sub

    Public Sub SLAM_AngleAxis_To_Quaternion(ByRef v() As Double, ByRef q() As Double)
        Dim th As Double = Math.Sqrt(v(0) * v(0) + v(1) * v(1) + v(2) * v(2))
        ReDim q(3)
        q(0) = Math.Cos(th / 2)
        Dim s As Double = If(th < 0.00000001, 0.5, Math.Sin(th / 2) / th)
        For i As Integer = 0 To 2
            q(i + 1) = v(i) * s
        Next
    End Sub

    Public Sub SLAM_Quaternion_To_AngleAxis(ByRef q() As Double, ByRef v() As Double)
        Dim w As Double = q(0), s As Double = Math.Sqrt(q(1) * q(1) + q(2) * q(2) + q(3) * q(3))
        If w < 0 Then w = -w : s = -s
        Dim th As Double = 2 * Math.Atan2(Math.Abs(s), w)
        ReDim v(2)
        Dim f As Double = If(Math.Abs(s) < 0.0000000001, 2, th / Math.Abs(s))
        Dim sg As Double = If(q(0) < 0, -1, 1)
        For i As Integer = 0 To 2
            v(i) = sg * q(i + 1) * f
        Next
    End Sub

    ''' <summary>Camera centre -Rᵀt of a 4×4 pose, as a 3×1 column.</summary>
    Public Sub SLAM_GetCenter(ByRef T(,) As Double, ByRef c(,) As Double)
        ReDim c(2, 0)
        For i As Integer = 0 To 2
            c(i, 0) = -(T(0, i) * T(0, 3) + T(1, i) * T(1, 3) + T(2, i) * T(2, 3))
        Next
    End Sub

    ''' <summary>True when RᵀR is the identity and det R is 1, within e.</summary>
    Public Function SLAM_IsRotationMatrix(ByRef r(,) As Double, ByVal e As Double) As Boolean
        Dim rt(,) As Double = MatMul(Transpose3(r), r)
        For i As Integer = 0 To 2
            For j As Integer = 0 To 2
                If Math.Abs(rt(i, j) - If(i = j, 1, 0)) > e Then Return False
            Next
        Next
        Dim det As Double = r(0, 0) * (r(1, 1) * r(2, 2) - r(1, 2) * r(2, 1)) - r(0, 1) * (r(1, 0) * r(2, 2) - r(1, 2) * r(2, 0)) + r(0, 2) * (r(1, 0) * r(2, 1) - r(1, 1) * r(2, 0))
        Return Math.Abs(det - 1) <= e
    End Function

    Private Shared Function MatMul(ByRef a(,) As Double, ByRef b(,) As Double) As Double(,)
        Dim n As Integer = a.GetLength(0), m As Integer = b.GetLength(1), p As Integer = a.GetLength(1)
        Dim c(n - 1, m - 1) As Double
        For i As Integer = 0 To n - 1
            For j As Integer = 0 To m - 1
                For k As Integer = 0 To p - 1
                    c(i, j) += a(i, k) * b(k, j)
                Next
            Next
        Next
        Return c
    End Function

    Private Shared Function Transpose3(ByRef a(,) As Double) As Double(,)
        Dim c(a.GetLength(1) - 1, a.GetLength(0) - 1) As Double
        For i As Integer = 0 To a.GetLength(0) - 1
            For j As Integer = 0 To a.GetLength(1) - 1
                c(j, i) = a(i, j)
            Next
        Next
        Return c
    End Function

    ''' <summary>Left Jacobian of SO3 at the rotation vector v (or the R given as 3×3).</summary>
    Public Sub SLAM_SO3_JacobiLeft(ByVal v() As Double, ByRef J(,) As Double)
        SO3Jacobi(v, J, 1, False)
    End Sub
    Public Sub SLAM_SO3_JacobiLeft(ByRef r(,) As Double, ByRef J(,) As Double)
        Dim v() As Double = Nothing
        SLAM_R_To_AngleAxis(r, v)
        SO3Jacobi(v, J, 1, False)
    End Sub
    Public Sub SLAM_SO3_JacobiRight(ByVal v() As Double, ByRef J(,) As Double)
        SO3Jacobi(v, J, -1, False)
    End Sub
    Public Sub SLAM_SO3_JacobiRight(ByRef r(,) As Double, ByRef J(,) As Double)
        Dim v() As Double = Nothing
        SLAM_R_To_AngleAxis(r, v)
        SO3Jacobi(v, J, -1, False)
    End Sub
    Public Sub SLAM_SO3_invJL(ByVal v() As Double, ByRef J(,) As Double)
        SO3Jacobi(v, J, 1, True)
    End Sub
    Public Sub SLAM_SO3_invJL(ByRef r(,) As Double, ByRef J(,) As Double)
        Dim v() As Double = Nothing
        SLAM_R_To_AngleAxis(r, v)
        SO3Jacobi(v, J, 1, True)
    End Sub
    Public Sub SLAM_SO3_invJr(ByVal v() As Double, ByRef J(,) As Double)
        SO3Jacobi(v, J, -1, True)
    End Sub
    Public Sub SLAM_SO3_invJr(ByRef r(,) As Double, ByRef J(,) As Double)
        Dim v() As Double = Nothing
        SLAM_R_To_AngleAxis(r, v)
        SO3Jacobi(v, J, -1, True)
    End Sub

    ''' <summary>
    ''' J_l = I + (1-cosθ)/θ² K + (θ-sinθ)/θ³ K², J_r the same at -v;
    ''' J_l⁻¹ = I - K/2 + (1/θ² - (1+cosθ)/(2θ sinθ)) K².
    ''' </summary>
    Private Sub SO3Jacobi(ByVal v() As Double, ByRef J(,) As Double, ByVal sg As Integer, ByVal inv As Boolean)
        Dim w() As Double = {sg * v(0), sg * v(1), sg * v(2)}
        Dim th As Double = Math.Sqrt(w(0) * w(0) + w(1) * w(1) + w(2) * w(2))
        Dim K(,) As Double = Nothing
        SLAM_AntiSymmetricMatrix(w, K)
        Dim K2(,) As Double = MatMul(K, K)
        Dim a, b As Double
        If inv Then
            a = -0.5
            b = If(th < 0.00001, 1.0 / 12, 1 / (th * th) - (1 + Math.Cos(th)) / (2 * th * Math.Sin(th)))
        ElseIf th < 0.00001 Then
            a = 0.5 : b = 1.0 / 6
        Else
            a = (1 - Math.Cos(th)) / (th * th) : b = (th - Math.Sin(th)) / (th * th * th)
        End If
        ReDim J(2, 2)
        For i As Integer = 0 To 2
            For c As Integer = 0 To 2
                J(i, c) = If(i = c, 1, 0) + a * K(i, c) + b * K2(i, c)
            Next
        Next
    End Sub

    ''' <summary>R = Rz(yaw)·Ry(pitch)·Rx(roll) to [roll, pitch, yaw].</summary>
    Public Sub SLAM_SO3_RToEuler(ByRef r(,) As Double, ByRef e() As Double)
        ReDim e(2)
        e(1) = Math.Asin(Math.Max(-1, Math.Min(1, -r(2, 0))))
        If Math.Abs(r(2, 0)) < 0.9999999999 Then
            e(0) = Math.Atan2(r(2, 1), r(2, 2)) : e(2) = Math.Atan2(r(1, 0), r(0, 0))
        Else
            e(0) = 0 : e(2) = Math.Atan2(-r(0, 1), r(1, 1))
        End If
    End Sub

    Public Sub SLAM_SO3_EulerToR(ByRef e() As Double, ByRef r(,) As Double)
        Dim cr As Double = Math.Cos(e(0)), sr As Double = Math.Sin(e(0))
        Dim cp As Double = Math.Cos(e(1)), sp As Double = Math.Sin(e(1))
        Dim cy As Double = Math.Cos(e(2)), sy As Double = Math.Sin(e(2))
        ReDim r(2, 2)
        r(0, 0) = cy * cp : r(0, 1) = cy * sp * sr - sy * cr : r(0, 2) = cy * sp * cr + sy * sr
        r(1, 0) = sy * cp : r(1, 1) = sy * sp * sr + cy * cr : r(1, 2) = sy * sp * cr - cy * sr
        r(2, 0) = -sp : r(2, 1) = cp * sr : r(2, 2) = cp * cr
    End Sub

    Public Sub SLAM_SO3_VToEuler(ByRef v() As Double, ByRef e() As Double)
        Dim r(,) As Double = Nothing
        SLAM_AngleAxis_To_R(v, r)
        SLAM_SO3_RToEuler(r, e)
    End Sub

    Public Sub SLAM_SO3_EulerToV(ByRef e() As Double, ByRef v() As Double)
        Dim r(,) As Double = Nothing
        SLAM_SO3_EulerToR(e, r)
        SLAM_R_To_AngleAxis(r, v)
    End Sub

    Public Sub SLAM_SO3_QuaternionToEuler(ByRef q() As Double, ByRef e() As Double)
        Dim r(,) As Double = Nothing
        Dim qn() As Double = Nothing
        NormVector(q, qn)
        SLAM_Quaternion_To_R(qn, r)
        SLAM_SO3_RToEuler(r, e)
    End Sub

    Public Sub SLAM_SO3_EulerToQuaternion(ByRef e() As Double, ByRef q() As Double)
        Dim r(,) As Double = Nothing
        SLAM_SO3_EulerToR(e, r)
        SLAM_R_To_Quaternion(r, q)
    End Sub
#End Region

#Region "LLT / LDLT"
    ' A symmetric matrix in skyline form: row i holds its lower part from its first non-zero
    ' column up to the diagonal, packed one row after another; J(i) is the diagonal's position.

    Private Shared Function SkyFirst(ByRef J() As Integer, ByVal i As Integer) As Integer
        If i = 0 Then Return 0
        Return i - (J(i) - J(i - 1)) + 1
    End Function

    ''' <summary>Cholesky factor L (same skyline form) of a; False when a is not positive definite.</summary>
    Public Function SolveEquation_LLT_Decomposition(ByRef a() As Double, ByRef J() As Integer, ByRef L() As Double) As Boolean
        ReDim L(a.Length - 1)
        For i As Integer = 0 To J.Length - 1
            Dim fi As Integer = SkyFirst(J, i)
            For c As Integer = fi To i
                Dim s As Double = a(J(i) - i + c)
                For p As Integer = Math.Max(fi, SkyFirst(J, c)) To c - 1
                    s -= L(J(i) - i + p) * L(J(c) - c + p)
                Next
                If c < i Then
                    L(J(i) - i + c) = s / L(J(c))
                Else
                    If s <= 0 Then Return False
                    L(J(i)) = Math.Sqrt(s)
                End If
            Next
        Next
        Return True
    End Function

    ''' <summary>Solves L·Lᵀ·x = b with a factor from SolveEquation_LLT_Decomposition.</summary>
    Public Sub SolveEquation_LLT(ByRef L() As Double, ByRef J() As Integer, ByRef b() As Double, ByRef x() As Double)
        Dim n As Integer = J.Length
        ReDim x(n - 1)
        For i As Integer = 0 To n - 1
            Dim s As Double = b(i)
            For p As Integer = SkyFirst(J, i) To i - 1
                s -= L(J(i) - i + p) * x(p)
            Next
            x(i) = s / L(J(i))
        Next
        For i As Integer = n - 1 To 0 Step -1
            x(i) /= L(J(i))
            For p As Integer = SkyFirst(J, i) To i - 1
                x(p) -= L(J(i) - i + p) * x(i)
            Next
        Next
    End Sub

    ''' <summary>a = L·D·Lᵀ with unit lower L: the result holds L off the diagonal and D on it. False on a zero pivot.</summary>
    Public Function SolveEquation_LDLT_Decomposition(ByRef a() As Double, ByRef J() As Integer, ByRef LD() As Double) As Boolean
        ReDim LD(a.Length - 1)
        For i As Integer = 0 To J.Length - 1
            Dim fi As Integer = SkyFirst(J, i)
            For c As Integer = fi To i
                Dim s As Double = a(J(i) - i + c)
                For p As Integer = Math.Max(fi, SkyFirst(J, c)) To c - 1
                    s -= LD(J(i) - i + p) * LD(J(c) - c + p) * LD(J(p))
                Next
                If c < i Then
                    LD(J(i) - i + c) = s / LD(J(c))
                Else
                    If s = 0 Then Return False
                    LD(J(i)) = s
                End If
            Next
        Next
        Return True
    End Function

    ''' <summary>Solves L·D·Lᵀ·x = b with a factor from SolveEquation_LDLT_Decomposition.</summary>
    Public Sub SolveEquation_LDLT(ByRef LD() As Double, ByRef J() As Integer, ByRef b() As Double, ByRef x() As Double)
        Dim n As Integer = J.Length
        ReDim x(n - 1)
        For i As Integer = 0 To n - 1
            Dim s As Double = b(i)
            For p As Integer = SkyFirst(J, i) To i - 1
                s -= LD(J(i) - i + p) * x(p)
            Next
            x(i) = s
        Next
        For i As Integer = 0 To n - 1
            x(i) /= LD(J(i))
        Next
        For i As Integer = n - 1 To 0 Step -1
            For p As Integer = SkyFirst(J, i) To i - 1
                x(p) -= LD(J(i) - i + p) * x(i)
            Next
        Next
    End Sub

    ''' <summary>The symmetric skyline matrix a times the matrix b (as many rows as J).</summary>
    Public Function CompressMul(ByRef a() As Double, ByRef J() As Integer, ByRef b(,) As Double) As Double(,)
        Dim n As Integer = J.Length, m As Integer = b.GetLength(1)
        Dim r(n - 1, m - 1) As Double
        For i As Integer = 0 To n - 1
            For c As Integer = SkyFirst(J, i) To i
                Dim v As Double = a(J(i) - i + c)
                For p As Integer = 0 To m - 1
                    r(i, p) += v * b(c, p)
                    If c <> i Then r(c, p) += v * b(i, p)
                Next
            Next
        Next
        Return r
    End Function
#End Region

#Region "compression"
    Private Shared Function CompressStream(ByVal st As IO.Stream, ByVal mode As Integer, ByVal compress As Boolean) As IO.Stream
        Dim m As IO.Compression.CompressionMode = If(compress, IO.Compression.CompressionMode.Compress, IO.Compression.CompressionMode.Decompress)
        If mode = 1 Then Return New IO.Compression.DeflateStream(st, m)
        Return New IO.Compression.GZipStream(st, m)
    End Function

    ''' <summary>Compresses one file's bytes (mode 0 gzip, 1 deflate) into dst.</summary>
    Public Function CompressFileOld(ByVal src As String, ByVal dst As String, ByVal mode As Integer) As Boolean
        If Not IO.File.Exists(src) Then Return False
        Using fi As IO.FileStream = IO.File.OpenRead(src), fo As IO.FileStream = IO.File.Create(dst), z As IO.Stream = CompressStream(fo, mode, True)
            fi.CopyTo(z)
        End Using
        Return True
    End Function

    Private Const PackTag As String = "ClassMatrixPack1"

    ''' <summary>
    ''' Compresses a file or a whole directory (mode 0 gzip, 1 deflate): the stream holds a tag,
    ''' the entry count, then each entry's relative name, length and bytes.
    ''' </summary>
    Public Function CompressFile(ByVal src As String, ByVal dst As String, ByVal mode As Integer) As Boolean
        Dim files As New List(Of String), root As String
        If IO.Directory.Exists(src) Then
            root = IO.Path.GetFullPath(src).TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
            files.AddRange(IO.Directory.GetFiles(src, "*", IO.SearchOption.AllDirectories))
        ElseIf IO.File.Exists(src) Then
            root = IO.Path.GetDirectoryName(IO.Path.GetFullPath(src)) & IO.Path.DirectorySeparatorChar
            files.Add(src)
        Else
            Return False
        End If
        Using fo As IO.FileStream = IO.File.Create(dst), z As IO.Stream = CompressStream(fo, mode, True), w As New IO.BinaryWriter(z)
            w.Write(PackTag)
            w.Write(files.Count)
            For Each f In files
                Dim b() As Byte = IO.File.ReadAllBytes(f)
                w.Write(IO.Path.GetFullPath(f).Substring(root.Length).Replace("\", "/"))
                w.Write(b.Length)
                w.Write(b)
            Next
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Decompresses src (mode 0 gzip, 1 deflate). A pack from CompressFile is unpacked into the
    ''' directory dst; a plain compressed file is written to the file dst.
    ''' </summary>
    Public Function DeCompressFile(ByVal src As String, ByVal dst As String, ByVal mode As Integer) As Boolean
        If Not IO.File.Exists(src) Then Return False
        Dim ms As New IO.MemoryStream
        Using fi As IO.FileStream = IO.File.OpenRead(src), z As IO.Stream = CompressStream(fi, mode, False)
            z.CopyTo(ms)
        End Using
        ms.Position = 0
        Dim r As New IO.BinaryReader(ms)
        Dim isPack As Boolean = False
        Try
            isPack = (r.ReadString() = PackTag)
        Catch ex As Exception
        End Try
        If Not isPack Then
            IO.File.WriteAllBytes(dst, ms.ToArray)
            Return True
        End If
        Dim n As Integer = r.ReadInt32()
        For i As Integer = 1 To n
            Dim name As String = r.ReadString()
            Dim b() As Byte = r.ReadBytes(r.ReadInt32())
            Dim f As String = IO.Path.Combine(dst, name.Replace("/", IO.Path.DirectorySeparatorChar))
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(f))
            IO.File.WriteAllBytes(f, b)
        Next
        Return True
    End Function
#End Region
End Class
