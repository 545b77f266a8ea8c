Imports System.Numerics
Partial Public Class FormNumber
    Inherits Form

    ''' <summary>
    ''' The quaternion operations of Case_q. A quaternion is a matrix variable of four elements
    ''' (w, x, y, z); a plain number or 1×1 matrix is the real quaternion (v, 0, 0, 0).
    ''' </summary>
    Public Enum TalentEnum As Byte
        QuaternionsAdd
        QuaternionsSub
        QuaternionsMul
        QuaternionsDiv
        QuaternionsDiv2
        QuaternionDotProduct
        QuaternionOuterProduct
        QuaternionEvenProduct
        QuaternionCrossPrdoduct
        QuaternionsPow
        QuaternionsInv
        QuaternionsConj
        QuaternionsAbs
        QuaternionsSign
        QuaternionsArg
        QuaternionsExp
        QuaternionsLog
        QuaternionsSqrt
        QuaternionsSin
        QuaternionsCos
        QuaternionsTan
        QuaternionsTan2
        QuaternionsCot
        QuaternionsCot2
        QuaternionsSinh
        QuaternionsCosh
        QuaternionsTanh
        QuaternionsTanh2
        QuaternionsCoth
        QuaternionsCoth2
        QuaternionsAsin
        QuaternionsAcos
        QuaternionsAtan
        QuaternionsAsinh
        QuaternionsAcosh
        QuaternionsAtanh
        QuaternionsAcoth
    End Enum

    Private Function GetQuaternion(ByVal s As String, ByVal k As Integer, ByRef q() As Double) As Boolean
        Dim m As Matrix = Nothing
        If GetMatrixFromVar(s, k, m) = False Then Return False
        If m.K1.Length = 1 Then
            q = New Double() {m.K1(0, 0), 0, 0, 0}
        ElseIf m.K1.Length = 4 Then
            q = CopyArry2DTo1D(m.K1)
        Else
            DispContant("第" & k.ToString & "个参数不是四元数(需4个元素)", False)
            Return False
        End If
        Return True
    End Function

    Private Shared Function QMul(a() As Double, b() As Double) As Double()
        Return New Double() {a(0) * b(0) - a(1) * b(1) - a(2) * b(2) - a(3) * b(3),
                             a(0) * b(1) + a(1) * b(0) + a(2) * b(3) - a(3) * b(2),
                             a(0) * b(2) - a(1) * b(3) + a(2) * b(0) + a(3) * b(1),
                             a(0) * b(3) + a(1) * b(2) - a(2) * b(1) + a(3) * b(0)}
    End Function

    Private Shared Function QConj(a() As Double) As Double()
        Return New Double() {a(0), -a(1), -a(2), -a(3)}
    End Function

    Private Shared Function QLin(a() As Double, ka As Double, b() As Double, kb As Double) As Double()
        Return New Double() {ka * a(0) + kb * b(0), ka * a(1) + kb * b(1), ka * a(2) + kb * b(2), ka * a(3) + kb * b(3)}
    End Function

    Private Shared Function QInv(a() As Double) As Double()
        Dim n2 As Double = a(0) * a(0) + a(1) * a(1) + a(2) * a(2) + a(3) * a(3)
        Return QLin(QConj(a), 1 / n2, a, 0)
    End Function

    ''' <summary>
    ''' f(q) for a function f with real Taylor coefficients: with z = w + i|v|, f(q) = Re f(z) +
    ''' (v/|v|) Im f(z). A real q takes the axis i.
    ''' </summary>
    Private Shared Function QFun(a() As Double, f As Func(Of Complex, Complex)) As Double()
        Dim nv As Double = Math.Sqrt(a(1) * a(1) + a(2) * a(2) + a(3) * a(3))
        Dim r As Complex = f(New Complex(a(0), nv))
        If nv = 0 Then Return New Double() {r.Real, r.Imaginary, 0, 0}
        Dim k As Double = r.Imaginary / nv
        Return New Double() {r.Real, k * a(1), k * a(2), k * a(3)}
    End Function

    Public Sub QuaternionsRun(ByVal a As String, ByVal b As String, ByVal name As String, ByVal type As TalentEnum)
        Dim p() As Double = Nothing, q() As Double = Nothing
        If GetQuaternion(a, 1, p) = False OrElse GetQuaternion(b, 2, q) = False Then Return
        Dim r() As Double
        Dim i As Complex = Complex.ImaginaryOne
        Select Case type
            Case TalentEnum.QuaternionsAdd : r = QLin(p, 1, q, 1)
            Case TalentEnum.QuaternionsSub : r = QLin(p, 1, q, -1)
            Case TalentEnum.QuaternionsMul : r = QMul(p, q)
            Case TalentEnum.QuaternionsDiv : r = QMul(p, QInv(q))
            Case TalentEnum.QuaternionsDiv2 : r = QMul(QInv(q), p)
            Case TalentEnum.QuaternionDotProduct : r = New Double() {p(0) * q(0) + p(1) * q(1) + p(2) * q(2) + p(3) * q(3)}
            Case TalentEnum.QuaternionOuterProduct : r = QLin(QMul(QConj(p), q), 0.5, QMul(QConj(q), p), -0.5)
            Case TalentEnum.QuaternionEvenProduct : r = QLin(QMul(p, q), 0.5, QMul(q, p), 0.5)
            Case TalentEnum.QuaternionCrossPrdoduct : r = QLin(QMul(p, q), 0.5, QMul(q, p), -0.5)
            Case TalentEnum.QuaternionsPow
                ' q^b = exp(log(q) b); a real power stays on the axis of q.
                r = QFun(QMul(QFun(p, AddressOf Complex.Log), q), AddressOf Complex.Exp)
            Case TalentEnum.QuaternionsInv : r = QInv(p)
            Case TalentEnum.QuaternionsConj : r = QConj(p)
            Case TalentEnum.QuaternionsAbs : r = New Double() {Math.Sqrt(p(0) * p(0) + p(1) * p(1) + p(2) * p(2) + p(3) * p(3))}
            Case TalentEnum.QuaternionsSign
                Dim nq As Double = Math.Sqrt(p(0) * p(0) + p(1) * p(1) + p(2) * p(2) + p(3) * p(3))
                r = If(nq = 0, p, QLin(p, 1 / nq, p, 0))
            Case TalentEnum.QuaternionsArg : r = New Double() {Math.Atan2(Math.Sqrt(p(1) * p(1) + p(2) * p(2) + p(3) * p(3)), p(0))}
            Case TalentEnum.QuaternionsExp : r = QFun(p, AddressOf Complex.Exp)
            Case TalentEnum.QuaternionsLog : r = QFun(p, AddressOf Complex.Log)
            Case TalentEnum.QuaternionsSqrt : r = QFun(p, AddressOf Complex.Sqrt)
            Case TalentEnum.QuaternionsSin : r = QFun(p, AddressOf Complex.Sin)
            Case TalentEnum.QuaternionsCos : r = QFun(p, AddressOf Complex.Cos)
            Case TalentEnum.QuaternionsTan : r = QMul(QFun(p, AddressOf Complex.Sin), QInv(QFun(p, AddressOf Complex.Cos)))
            Case TalentEnum.QuaternionsTan2 : r = QFun(p, AddressOf Complex.Tan)
            Case TalentEnum.QuaternionsCot : r = QMul(QFun(p, AddressOf Complex.Cos), QInv(QFun(p, AddressOf Complex.Sin)))
            Case TalentEnum.QuaternionsCot2 : r = QFun(p, Function(z) 1 / Complex.Tan(z))
            Case TalentEnum.QuaternionsSinh : r = QFun(p, AddressOf Complex.Sinh)
            Case TalentEnum.QuaternionsCosh : r = QFun(p, AddressOf Complex.Cosh)
            Case TalentEnum.QuaternionsTanh : r = QMul(QFun(p, AddressOf Complex.Sinh), QInv(QFun(p, AddressOf Complex.Cosh)))
            Case TalentEnum.QuaternionsTanh2 : r = QFun(p, AddressOf Complex.Tanh)
            Case TalentEnum.QuaternionsCoth : r = QMul(QFun(p, AddressOf Complex.Cosh), QInv(QFun(p, AddressOf Complex.Sinh)))
            Case TalentEnum.QuaternionsCoth2 : r = QFun(p, Function(z) 1 / Complex.Tanh(z))
            Case TalentEnum.QuaternionsAsin : r = QFun(p, AddressOf Complex.Asin)
            Case TalentEnum.QuaternionsAcos : r = QFun(p, AddressOf Complex.Acos)
            Case TalentEnum.QuaternionsAtan : r = QFun(p, AddressOf Complex.Atan)
            Case TalentEnum.QuaternionsAsinh : r = QFun(p, Function(z) Complex.Log(z + Complex.Sqrt(z * z + 1)))
            Case TalentEnum.QuaternionsAcosh : r = QFun(p, Function(z) Complex.Log(z + Complex.Sqrt(z + 1) * Complex.Sqrt(z - 1)))
            Case TalentEnum.QuaternionsAtanh : r = QFun(p, Function(z) 0.5 * Complex.Log((1 + z) / (1 - z)))
            Case Else : r = QFun(p, Function(z) 0.5 * Complex.Log((z + 1) / (z - 1))) ' QuaternionsAcoth
        End Select
        Dim k(0, r.Length - 1) As Double
        For j As Integer = 0 To r.Length - 1
            k(0, j) = r(j)
        Next
        ShowMatrix(k, name)
    End Sub

    ''' <summary>
    ''' quadprognlp Q,g,A,c,B,d,xtype,xmax,xmin,x0,seed,nbird,loop1,loop2: minimises x'Qx + g'x with
    ''' A x &lt;= c and B x = d (ModuleLineProg.QuadProgNLP). Empty constraint pairs become one zero
    ''' row, which that function reads as "no constraint"; xtype 1 continuous, 2 integer, 3 0-1.
    ''' </summary>
    Private Overloads Sub QuadProgNLP(Q As String, g As String, A As String, c As String, B As String, d As String, xtype As String, xmax As String, xmin As String, x0 As String, seed As String, nbird As String, loop1 As String, loop2 As String)
        Dim Q_ As Matrix = Nothing
        If GetMatrixFromVar(Q, 1, Q_) = False Then Return
        Dim n As Integer = Q_.K1.GetLength(0)
        If Q_.K1.Length <> n * n Then DispContant("第1个参数必须为方阵", False) : Return
        Dim g_(n - 1), xt(n - 1), xmx(n - 1), xmn(n - 1), x(n - 1) As Double
        If Get1DFromVar(g, 2, 0, g_) = False OrElse Get1DFromVar(xtype, 7, 1, xt) = False OrElse
           Get1DFromVar(xmax, 8, 1.0E+300, xmx) = False OrElse Get1DFromVar(xmin, 9, -1.0E+300, xmn) = False OrElse
           Get1DFromVar(x0, 10, 0, x) = False Then Return
        Dim mats(3)(,) As Double, vecs(3)() As Double
        Dim args() As String = {A, c, B, d}
        For t As Integer = 0 To 2 Step 2
            If args(t) = "" Then
                mats(t) = New Double(0, n - 1) {}
                vecs(t) = New Double() {0}
                Continue For
            End If
            Dim M As Matrix = Nothing, V As Matrix = Nothing
            If GetMatrixFromVar(args(t), t + 3, M) = False OrElse GetMatrixFromVar(args(t + 1), t + 4, V) = False Then Return
            If M.K1.GetLength(1) <> n OrElse V.K1.Length <> M.K1.GetLength(0) Then DispContant("第" & (t + 3).ToString & "," & (t + 4).ToString & "个参数维数不匹配", False) : Return
            mats(t) = M.K1
            vecs(t) = CopyArry2DTo1D(V.K1)
        Next
        Dim iv(3) As Integer
        Dim defs() As Integer = {0, 64, 200, 50}
        Dim ss() As String = {seed, nbird, loop1, loop2}
        For t As Integer = 0 To 3
            iv(t) = defs(t)
            If ss(t) <> "" AndAlso GetIntFromVar(ss(t), iv(t), 11 + t, If(t = 0, Integer.MinValue, 1), Integer.MaxValue) = False Then Return
        Next
        Dim minf As Double
        Dim ok As Boolean = ModuleLineProg.QuadProgNLP(Q_.K1, g_, mats(0), vecs(0), mats(2), vecs(2), xt, xmx, xmn, x, iv(0), iv(1), iv(2), iv(3), minf)
        DispContant("最小值: " & minf.ToString & If(ok, "", " (约束未严格满足)"), False)
        ShowMatrix(x, 0)
    End Sub
End Class
