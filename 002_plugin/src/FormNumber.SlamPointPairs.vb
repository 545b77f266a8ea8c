Partial Public Class FormNumber
    Inherits Form

    ' The SLAM geometry commands of Case_s (FormNumber.CaseS.vb) that work on matched point sets:
    ' row k of the first point matrix pairs with row k of the second.

    ''' <summary>Argument k as a point matrix: rows of 2 (or, with homog, 3 homogeneous) values; homogeneous rows come back divided by their third value.</summary>
    Private Function SlamPoints(ByVal s As String, ByVal k As Integer, ByVal minRows As Integer, ByVal homog As Boolean, ByRef p(,) As Double) As Boolean
        Dim m As Matrix = Nothing
        If GetMatrixFromVar(s, k, m) = False Then Return False
        Dim r As Integer = m.K1.GetLength(0), c As Integer = m.K1.GetLength(1)
        If r < minRows OrElse Not (c = 2 OrElse c = 3) Then
            DispContant("第" & k.ToString & "个参数须为至少" & minRows.ToString & "行、2或3列的点矩阵", False)
            Return False
        End If
        If Not homog Then p = m.K1 : Return True
        ReDim p(r - 1, 1)
        For i As Integer = 0 To r - 1
            Dim w As Double = If(c = 3, m.K1(i, 2), 1)
            If w = 0 Then DispContant("第" & k.ToString & "个参数第" & (i + 1).ToString & "行为无穷远点", False) : Return False
            p(i, 0) = m.K1(i, 0) / w : p(i, 1) = m.K1(i, 1) / w
        Next
        Return True
    End Function

    Private Shared Function SlamMul(ByVal a(,) As Double, ByVal b(,) As Double) As Double(,)
        Dim r(a.GetLength(0) - 1, b.GetLength(1) - 1) As Double
        For i As Integer = 0 To a.GetLength(0) - 1
            For j As Integer = 0 To b.GetLength(1) - 1
                For k As Integer = 0 To a.GetLength(1) - 1
                    r(i, j) += a(i, k) * b(k, j)
                Next
            Next
        Next
        Return r
    End Function

    Private Shared Function SlamT(ByVal a(,) As Double) As Double(,)
        Dim r(a.GetLength(1) - 1, a.GetLength(0) - 1) As Double
        For i As Integer = 0 To a.GetLength(0) - 1
            For j As Integer = 0 To a.GetLength(1) - 1
                r(j, i) = a(i, j)
            Next
        Next
        Return r
    End Function

    ''' <summary>Hartley's normalisation: the 3×3 T that moves the points' centroid to the origin and their mean distance to √2.</summary>
    Private Shared Function SlamNormT(ByVal p(,) As Double) As Double(,)
        Dim n As Integer = p.GetLength(0), cx As Double = 0, cy As Double = 0, d As Double = 0
        For i As Integer = 0 To n - 1
            cx += p(i, 0) / n : cy += p(i, 1) / n
        Next
        For i As Integer = 0 To n - 1
            d += Math.Sqrt((p(i, 0) - cx) ^ 2 + (p(i, 1) - cy) ^ 2) / n
        Next
        Dim s As Double = If(d > 0, Math.Sqrt(2) / d, 1)
        Return {{s, 0, -s * cx}, {0, s, -s * cy}, {0, 0, 1}}
    End Function

    ''' <summary>The unit vector h that minimises |A·h| (the right singular vector of the smallest singular value), as a 3×3 matrix by rows.</summary>
    Private Shared Function SlamNullSpace(ByVal rows As List(Of Double())) As Double(,)
        Dim AtA(8, 8) As Double
        For Each r As Double() In rows
            For i As Integer = 0 To 8
                For j As Integer = 0 To 8
                    AtA(i, j) += r(i) * r(j)
                Next
            Next
        Next
        Dim U(,) As Double = Nothing, S() As Double = Nothing, V(,) As Double = Nothing
        ClassMatrix.SvdJacobi(AtA, U, S, V)
        Dim h(2, 2) As Double
        For i As Integer = 0 To 8
            h(i \ 3, i Mod 3) = V(i, 8)
        Next
        Return h
    End Function

    ''' <summary>M scaled so that M(2,2) = 1 (when it is not zero).</summary>
    Private Shared Sub SlamScale22(ByRef h(,) As Double)
        Dim d As Double = h(2, 2)
        If Math.Abs(d) < 1.0E-300 Then Return
        For i As Integer = 0 To 2
            For j As Integer = 0 To 2
                h(i, j) /= d
            Next
        Next
    End Sub

    ''' <summary>
    ''' slam_hmatrixbypoint(p0,p1): the homography H with p1 ~ H·p0 from four or more matched
    ''' image points (rows of x,y or of homogeneous x,y,w), by the normalised direct linear transform.
    ''' </summary>
    Private Sub SLAM_HomographyMatrix(ByVal p0 As String, ByVal p1 As String)
        Dim a(,) As Double = Nothing, b(,) As Double = Nothing
        If Not SlamPoints(p0, 1, 4, True, a) OrElse Not SlamPoints(p1, 2, 4, True, b) Then Return
        If a.GetLength(0) <> b.GetLength(0) Then DispContant("第1、2个参数的行数不一致", False) : Return
        Dim T0(,) As Double = SlamNormT(a), T1(,) As Double = SlamNormT(b)
        Dim rows As New List(Of Double())
        For i As Integer = 0 To a.GetLength(0) - 1
            Dim x As Double = T0(0, 0) * a(i, 0) + T0(0, 2), y As Double = T0(1, 1) * a(i, 1) + T0(1, 2)
            Dim u As Double = T1(0, 0) * b(i, 0) + T1(0, 2), v As Double = T1(1, 1) * b(i, 1) + T1(1, 2)
            rows.Add({-x, -y, -1, 0, 0, 0, u * x, u * y, u})
            rows.Add({0, 0, 0, -x, -y, -1, v * x, v * y, v})
        Next
        Dim s1 As Double = T1(0, 0)
        Dim T1inv(,) As Double = {{1 / s1, 0, -T1(0, 2) / s1}, {0, 1 / s1, -T1(1, 2) / s1}, {0, 0, 1}}
        Dim H(,) As Double = SlamMul(SlamMul(T1inv, SlamNullSpace(rows)), T0)
        SlamScale22(H)
        ShowMatrix(H, 0)
    End Sub

    ''' <summary>
    ''' slam_fundamentalmatrix(p0,p1[,K]): the fundamental matrix F with p1ᵀ·F·p0 = 0 from eight or
    ''' more matched image points, by the normalised eight-point algorithm with rank 2 enforced
    ''' (mode 0). With the camera matrix K the essential matrix E = Kᵀ·F·K, projected onto equal
    ''' singular values, is shown second. Mode 1 takes the points as normalised camera coordinates
    ''' and gives E directly.
    ''' </summary>
    Private Sub SLAM_FEMatrix(ByVal p0 As String, ByVal p1 As String, ByVal k As String, ByVal mode As Integer)
        Dim a(,) As Double = Nothing, b(,) As Double = Nothing, km As Matrix = Nothing
        If Not SlamPoints(p0, 1, 8, True, a) OrElse Not SlamPoints(p1, 2, 8, True, b) Then Return
        If a.GetLength(0) <> b.GetLength(0) Then DispContant("第1、2个参数的行数不一致", False) : Return
        If k <> "" Then
            If GetMatrixFromVar(k, 3, km) = False Then Return
            If km.K1.GetLength(0) <> 3 OrElse km.K1.GetLength(1) <> 3 Then DispContant("第3个参数须为3*3的相机内参矩阵", False) : Return
        End If
        Dim T0(,) As Double = SlamNormT(a), T1(,) As Double = SlamNormT(b)
        Dim rows As New List(Of Double())
        For i As Integer = 0 To a.GetLength(0) - 1
            Dim x As Double = T0(0, 0) * a(i, 0) + T0(0, 2), y As Double = T0(1, 1) * a(i, 1) + T0(1, 2)
            Dim u As Double = T1(0, 0) * b(i, 0) + T1(0, 2), v As Double = T1(1, 1) * b(i, 1) + T1(1, 2)
            rows.Add({u * x, u * y, u, v * x, v * y, v, x, y, 1})
        Next
        Dim F(,) As Double = SlamRank2(SlamNullSpace(rows), mode <> 0)
        F = SlamMul(SlamMul(SlamT(T1), F), T0)
        If mode <> 0 Then F = SlamRank2(F, True)
        SlamScale22(F)
        ShowMatrix(F, 0)
        If mode = 0 AndAlso km IsNot Nothing Then ShowMatrix(SlamRank2(SlamMul(SlamMul(SlamT(km.K1), F), km.K1), True), 1)
    End Sub

    ''' <summary>M with its smallest singular value set to 0; isE also makes the other two equal (their mean).</summary>
    Private Shared Function SlamRank2(ByVal m(,) As Double, ByVal isE As Boolean) As Double(,)
        Dim U(,) As Double = Nothing, S() As Double = Nothing, V(,) As Double = Nothing
        ClassMatrix.SvdJacobi(m, U, S, V)
        If isE Then S(0) = (S(0) + S(1)) / 2 : S(1) = S(0)
        Dim D(,) As Double = {{S(0), 0, 0}, {0, S(1), 0}, {0, 0, 0}}
        Return SlamMul(SlamMul(U, D), SlamT(V))
    End Function

    ''' <summary>
    ''' slam_rigidtransformation(p0,p1[,w[,isScale]]): R, t (and with isScale ≠ 0 the scale s) with
    ''' p1 ≈ s·R·p0 + t for matched points (rows of 2 or 3 coordinates) in the weighted least-squares
    ''' sense (Kabsch, Umeyama's scale); w holds one weight per row (empty: all 1). Shows R, t and,
    ''' when asked, s, as pointcloud_icp does.
    ''' </summary>
    Private Sub SLAM_RigidTransformation(ByVal p0 As String, ByVal p1 As String, ByVal w As String, ByVal isScale As String)
        Dim a(,) As Double = Nothing, b(,) As Double = Nothing
        If Not SlamPoints(p0, 1, 2, False, a) OrElse Not SlamPoints(p1, 2, 2, False, b) Then Return
        Dim n As Integer = a.GetLength(0), d As Integer = a.GetLength(1)
        If n <> b.GetLength(0) OrElse d <> b.GetLength(1) Then DispContant("第1、2个参数的维数不一致", False) : Return
        Dim wv(n - 1) As Double
        For i As Integer = 0 To n - 1 : wv(i) = 1 : Next
        If w <> "" Then
            Dim wm As Matrix = Nothing
            If GetMatrixFromVar(w, 3, wm) = False Then Return
            wv = CopyArry2DTo1D(wm.K1)
            If wv.Length <> n OrElse wv.Any(Function(x) x < 0) OrElse wv.Sum <= 0 Then DispContant("第3个参数须为与点数相同个数的非负权重", False) : Return
        End If
        Dim sc As Double = 0
        If isScale <> "" AndAlso Not ArgDouble(isScale, 4, sc) Then Return
        Dim sw As Double = wv.Sum, c0(d - 1), c1(d - 1) As Double
        For i As Integer = 0 To n - 1
            For j As Integer = 0 To d - 1
                c0(j) += wv(i) * a(i, j) / sw : c1(j) += wv(i) * b(i, j) / sw
            Next
        Next
        Dim Hm(d - 1, d - 1) As Double, var0 As Double = 0
        For i As Integer = 0 To n - 1
            For j As Integer = 0 To d - 1
                var0 += wv(i) * (a(i, j) - c0(j)) ^ 2
                For l As Integer = 0 To d - 1
                    Hm(j, l) += wv(i) * (a(i, j) - c0(j)) * (b(i, l) - c1(l))
                Next
            Next
        Next
        ' Hm = U·S·Vᵀ; R = V·D·Uᵀ with D = diag(1, .., det(V·Uᵀ)) so that R is a rotation.
        Dim U(,) As Double = Nothing, S() As Double = Nothing, V(,) As Double = Nothing
        ClassMatrix.SvdJacobi(Hm, U, S, V)
        Dim R(,) As Double = SlamMul(V, SlamT(U))
        Dim det As Double = If(d = 2, R(0, 0) * R(1, 1) - R(0, 1) * R(1, 0),
            R(0, 0) * (R(1, 1) * R(2, 2) - R(1, 2) * R(2, 1)) - R(0, 1) * (R(1, 0) * R(2, 2) - R(1, 2) * R(2, 0)) + R(0, 2) * (R(1, 0) * R(2, 1) - R(1, 1) * R(2, 0)))
        If det < 0 Then
            For i As Integer = 0 To d - 1 : V(i, d - 1) = -V(i, d - 1) : Next
            S(d - 1) = -S(d - 1)
            R = SlamMul(V, SlamT(U))
        End If
        Dim scl As Double = If(sc <> 0 AndAlso var0 > 0, S.Sum / var0, 1)
        Dim t(d - 1) As Double
        For i As Integer = 0 To d - 1
            t(i) = c1(i)
            For j As Integer = 0 To d - 1 : t(i) -= scl * R(i, j) * c0(j) : Next
        Next
        ShowMatrix(R, 0)
        ShowMatrix(t, 1)
        If sc <> 0 Then ShowMatrix(scl, 2)
    End Sub
End Class
