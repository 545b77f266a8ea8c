Imports System.Text.RegularExpressions
''' <summary>
''' The last commands of Case_s (FormNumber.CaseS.vb) and Case_o (FormNumber.CaseO.vb): expression weight
''' and constant term, value maps, surface moves, the stored sparse matrix, ODE parameter fitting
''' and code obfuscation.
''' </summary>
Partial Public Class FormNumber

    ''' <summary>
    ''' symexpressionweight(f1, f2, ...): for each expression, the number of its operators and
    ''' function calls (isTree True), or symexpressionweight2: its length without spaces.
    ''' </summary>
    Private Sub SymExpressionWeight(ByVal arry() As String, ByVal isTree As Boolean)
        Dim w(arry.Length - 1) As Double
        For i As Integer = 0 To arry.Length - 1
            Dim s As String = ArgText(arry(i)).Replace(" ", "")
            If isTree Then
                w(i) = Regex.Matches(s, "[+\-*/^]|[a-z_]\w*\s*\(", RegexOptions.IgnoreCase).Count
            Else
                w(i) = s.Length
            End If
        Next
        ShowMatrix(w, 0)
    End Sub

    ''' <summary>symconstant(f): the sum of the top-level terms of f that hold no letter.</summary>
    Private Sub SymConstant(ByVal a As String)
        Dim s As String = ArgText(a).Replace(" ", "")
        Dim terms As New List(Of String), depth As Integer = 0, start As Integer = 0
        For i As Integer = 0 To s.Length - 1
            Dim c As Char = s(i)
            If c = "("c Then depth += 1
            If c = ")"c Then depth -= 1
            If depth = 0 AndAlso i > start AndAlso (c = "+"c OrElse c = "-"c) AndAlso "*/^eE".IndexOf(s(i - 1)) = -1 Then
                terms.Add(s.Substring(start, i - start)) : start = i
            End If
        Next
        terms.Add(s.Substring(start))
        Dim v As Double = 0
        Try
            For Each t As String In terms
                If t <> "" AndAlso Not Regex.IsMatch(t, "[a-df-z_]|e[a-z(]", RegexOptions.IgnoreCase) Then
                    v += CDbl(New DataTable().Compute(t, ""))
                End If
            Next
        Catch ex As Exception
            DispContant("SymConstant:表达式有误", False) : Return
        End Try
        ShowMatrix(v, 0)
    End Sub

    ''' <summary>setvarmap(x, t): x with every element equal to t(k,0) replaced by t(k,1).</summary>
    Private Sub SetVarMap(ByVal a As String, ByVal b As String)
        Dim x As Matrix = Nothing, t As Matrix = Nothing
        If GetMatrixFromVar(a, 1, x) = False OrElse GetMatrixFromVar(b, 2, t) = False Then Return
        If t.K1.GetLength(1) <> 2 Then DispContant("第2个参数应为2列的映射表", False) : Return
        Dim r(,) As Double = CType(x.K1.Clone, Double(,))
        For i As Integer = 0 To r.GetLength(0) - 1
            For j As Integer = 0 To r.GetLength(1) - 1
                For k As Integer = 0 To t.K1.GetLength(0) - 1
                    If r(i, j) = t.K1(k, 0) Then r(i, j) = t.K1(k, 1) : Exit For
                Next
            Next
        Next
        ShowMatrix(r, 0)
    End Sub

    ''' <summary>
    ''' surfmove(x, y, z, dx, dy, dz, k, mode): the surface x, y, z moved by k·(dx, dy, dz). mode 1
    ''' shows the moved x, y, z as three answers; mode -1 also writes them back into x, y, z.
    ''' </summary>
    Private Sub SureFaceMove(ByVal sx As String, ByVal sy As String, ByVal sz As String, ByVal dx As String, ByVal dy As String, ByVal dz As String,
                             ByVal sk As String, ByVal mode As String)
        Dim m(2) As Matrix, d(2), k, md As Double
        If GetMatrixFromVar(sx, 1, m(0)) = False OrElse GetMatrixFromVar(sy, 2, m(1)) = False OrElse GetMatrixFromVar(sz, 3, m(2)) = False Then Return
        If ArgDouble(dx, 4, d(0)) = False OrElse ArgDouble(dy, 5, d(1)) = False OrElse ArgDouble(dz, 6, d(2)) = False Then Return
        If ArgDouble(sk, 7, k) = False OrElse ArgDouble(mode, 8, md) = False Then Return
        If m(0).K1.Length <> m(1).K1.Length OrElse m(0).K1.Length <> m(2).K1.Length Then DispContant("第1、2、3个矩阵变量参数维数不一致", False) : Return
        For c As Integer = 0 To 2
            Dim r(,) As Double = CType(m(c).K1.Clone, Double(,))
            For i As Integer = 0 To r.GetLength(0) - 1
                For j As Integer = 0 To r.GetLength(1) - 1
                    r(i, j) += k * d(c)
                Next
            Next
            If md < 0 Then m(c).K1 = r
            ShowMatrix(r, c)
        Next
    End Sub

    ''' <summary>The sparse matrix that the smatrix commands keep: (row, col) → value.</summary>
    Private sMatrix_ As Dictionary(Of Long, Double) = Nothing
    Private sMatrixRows_, sMatrixCols_ As Integer

    ''' <summary>
    ''' smatrixset(a) keeps matrix a (or an n×3 table of value, row, col and the sizes m, n) as the
    ''' sparse matrix; smatrixmul(x) gives S·x; smatrixsolve(b) solves S·x = b; smatrixinfo gives
    ''' [rows, cols, nonzeros]; smatrixclose drops it.
    ''' </summary>
    Private Sub SMatrix_Fun(ByVal arry() As String, ByVal code As Integer)
        If code = 0 Then sMatrix_ = Nothing : Return
        If code <> 1 AndAlso sMatrix_ Is Nothing Then DispContant("稀疏矩阵未设置,先用SMatrixSet", False) : Return
        If code = 4 Then ShowMatrix(New Double(,) {{sMatrixRows_, sMatrixCols_, sMatrix_.Count}}, 0) : Return
        Dim am As Matrix = Nothing
        If arry.Length < 1 OrElse GetMatrixFromVar(arry(0), 1, am) = False Then Return
        Dim k(,) As Double = am.K1
        Select Case code
            Case 1
                sMatrix_ = New Dictionary(Of Long, Double)
                If arry.Length = 3 AndAlso k.GetLength(1) = 3 Then
                    Dim m, n As Double
                    If ArgDouble(arry(1), 2, m) = False OrElse ArgDouble(arry(2), 3, n) = False Then sMatrix_ = Nothing : Return
                    sMatrixRows_ = CInt(m) : sMatrixCols_ = CInt(n)
                    For i As Integer = 0 To k.GetLength(0) - 1
                        If k(i, 0) <> 0 Then sMatrix_(CLng(k(i, 1) - 1) * sMatrixCols_ + CLng(k(i, 2) - 1)) = k(i, 0)
                    Next
                Else
                    sMatrixRows_ = k.GetLength(0) : sMatrixCols_ = k.GetLength(1)
                    For i As Integer = 0 To sMatrixRows_ - 1
                        For j As Integer = 0 To sMatrixCols_ - 1
                            If k(i, j) <> 0 Then sMatrix_(CLng(i) * sMatrixCols_ + j) = k(i, j)
                        Next
                    Next
                End If
            Case 2
                If k.GetLength(0) <> sMatrixCols_ Then DispContant("矩阵维数不一致", False) : Return
                Dim r(sMatrixRows_ - 1, k.GetLength(1) - 1) As Double
                For Each kv In sMatrix_
                    Dim i As Integer = CInt(kv.Key \ sMatrixCols_), j As Integer = CInt(kv.Key Mod sMatrixCols_)
                    For c As Integer = 0 To k.GetLength(1) - 1
                        r(i, c) += kv.Value * k(j, c)
                    Next
                Next
                ShowMatrix(r, 0)
            Case 3
                If sMatrixRows_ <> sMatrixCols_ OrElse k.GetLength(0) <> sMatrixRows_ Then DispContant("矩阵维数不一致", False) : Return
                ' Gauss elimination with partial pivoting on the dense copy.
                Dim n As Integer = sMatrixRows_, w As Integer = k.GetLength(1)
                Dim A(n - 1, n + w - 1) As Double
                For Each kv In sMatrix_
                    A(CInt(kv.Key \ n), CInt(kv.Key Mod n)) = kv.Value
                Next
                For i As Integer = 0 To n - 1
                    For c As Integer = 0 To w - 1 : A(i, n + c) = k(i, c) : Next
                Next
                For c As Integer = 0 To n - 1
                    Dim p As Integer = c
                    For i As Integer = c + 1 To n - 1
                        If Math.Abs(A(i, c)) > Math.Abs(A(p, c)) Then p = i
                    Next
                    If A(p, c) = 0 Then DispContant("稀疏矩阵奇异", False) : Return
                    For j As Integer = 0 To n + w - 1
                        Dim t As Double = A(c, j) : A(c, j) = A(p, j) : A(p, j) = t
                    Next
                    For i As Integer = 0 To n - 1
                        If i <> c AndAlso A(i, c) <> 0 Then
                            Dim f As Double = A(i, c) / A(c, c)
                            For j As Integer = c To n + w - 1 : A(i, j) -= f * A(c, j) : Next
                        End If
                    Next
                Next
                Dim x(n - 1, w - 1) As Double
                For i As Integer = 0 To n - 1
                    For c As Integer = 0 To w - 1 : x(i, c) = A(i, n + c) / A(i, i) : Next
                Next
                ShowMatrix(x, 0)
        End Select
    End Sub

    ''' <summary>
    ''' odenlinfitrk4(f, a, a0, x0, y0, xs, ys, h, eps, loop[, ...], method, 1): fits the parameters
    ''' a (names separated by ",") of the ODE system f (equations separated by ";", in x, y1..yn)
    ''' so that its solution from y(x0) = y0 meets the observed ys (a row per point of xs, a column
    ''' per equation; fewer columns fit the first equations). h is the step (0: the spacing of xs),
    ''' eps the stop on the change of the squared error and loop the most iterations of the
    ''' Levenberg–Marquardt search with numerical derivatives. The arguments after the tenth are
    ''' not used. Answers: the parameters, then the squared error.
    ''' </summary>
    Public Shared OdeFitP() As Double

    Private Sub nlinFitODE(ByVal f As String, ByVal sa As String, ByVal sa0 As String, ByVal sx0 As String, ByVal sy0 As String, ByVal sxs As String,
                           ByVal sys As String, ByVal sh As String, ByVal seps As String, ByVal sloop As String,
                           ByVal u1 As String, ByVal u2 As String, ByVal u3 As String, ByVal u4 As String, ByVal u5 As String, ByVal u6 As String,
                           ByVal smethod As String, ByVal mode As Integer)
        Dim names() As String = ArgText(sa).Split(","c).Select(Function(s) s.Trim.ToLower).Where(Function(s) s <> "").ToArray
        Dim a0m As Matrix = Nothing, y0m As Matrix = Nothing, xm As Matrix = Nothing, ym As Matrix = Nothing
        Dim x0, h, eps, lp, md As Double
        If GetMatrixFromVar(sa0, 3, a0m) = False OrElse ArgDouble(sx0, 4, x0) = False OrElse GetMatrixFromVar(sy0, 5, y0m) = False Then Return
        If GetMatrixFromVar(sxs, 6, xm) = False OrElse GetMatrixFromVar(sys, 7, ym) = False Then Return
        If ArgDouble(sh, 8, h) = False OrElse ArgDouble(seps, 9, eps) = False OrElse ArgDouble(sloop, 10, lp) = False OrElse ArgDouble(smethod, 17, md) = False Then Return
        Dim a() As Double = CopyArry2DTo1D(a0m.K1)
        If a.Length <> names.Length Then DispContant("初值个数与参数个数不一致", False) : Return
        ' The parameters become elements of OdeFitP, which the compiled equations read.
        Dim fs As String = ArgText(f)
        For i As Integer = 0 To names.Length - 1
            fs = Regex.Replace(fs, "\b" & Regex.Escape(names(i)) & "\b", "FormNumber.OdeFitP(" & i.ToString & ")", RegexOptions.IgnoreCase)
        Next
        Dim n As Integer
        Dim fun As ModuleFun2.ODEFunPtr2 = ODECompile(fs, n)
        If fun Is Nothing Then Return
        Dim y0() As Double = CopyArry2DTo1D(y0m.K1), xv() As Double = CopyArry2DTo1D(xm.K1)
        Dim obs(,) As Double = ym.K1
        If y0.Length <> n OrElse obs.GetLength(0) <> xv.Length OrElse obs.GetLength(1) > n Then DispContant("数据维数不一致", False) : Return
        Dim method As Integer = If(md < 1 OrElse md > 7, 1, CInt(md))
        Dim resid = Function(p() As Double) As Double()
                        OdeFitP = p
                        Dim y() As Double = CType(y0.Clone, Double()), x As Double = x0
                        Dim r(xv.Length * obs.GetLength(1) - 1) As Double
                        For i As Integer = 0 To xv.Length - 1
                            Dim steps As Integer = If(h > 0, Math.Max(1, CInt(Math.Ceiling(Math.Abs(xv(i) - x) / h))), 1)
                            Dim dh As Double = (xv(i) - x) / steps
                            For s As Integer = 1 To steps
                                If dh <> 0 Then ODEStep(fun, method, x, y, dh)
                                x += dh
                            Next
                            For c As Integer = 0 To obs.GetLength(1) - 1 : r(i * obs.GetLength(1) + c) = y(c) - obs(i, c) : Next
                        Next
                        Return r
                    End Function
        Dim sq = Function(r() As Double) r.Sum(Function(v) v * v)
        Dim r0() As Double = resid(a), e0 As Double = sq(r0), lam As Double = 0.001
        For it As Integer = 1 To CInt(Math.Max(1, lp))
            Dim m As Integer = a.Length, J(r0.Length - 1, m - 1) As Double
            For k As Integer = 0 To m - 1
                Dim ap() As Double = CType(a.Clone, Double()), dk As Double = 1.0E-6 * Math.Max(1, Math.Abs(a(k)))
                ap(k) += dk
                Dim rk() As Double = resid(ap)
                For i As Integer = 0 To r0.Length - 1 : J(i, k) = (rk(i) - r0(i)) / dk : Next
            Next
            Dim B(m - 1, m - 1) As Double, d(m - 1) As Double
            For p As Integer = 0 To m - 1
                For q As Integer = 0 To m - 1
                    For i As Integer = 0 To r0.Length - 1 : B(p, q) += J(i, p) * J(i, q) : Next
                Next
                B(p, p) *= 1 + lam
                For i As Integer = 0 To r0.Length - 1 : d(p) -= J(i, p) * r0(i) : Next
            Next
            If NLinSolveLinear(B, d) = False Then Exit For
            Dim an() As Double = a.Select(Function(v, i) v + d(i)).ToArray
            Dim rn() As Double = resid(an), en As Double = sq(rn)
            If en < e0 Then
                Dim done As Boolean = e0 - en < eps
                a = an : r0 = rn : e0 = en : lam /= 10
                If done Then Exit For
            Else
                lam *= 10
            End If
        Next
        ShowMatrix(a, 0)
        ShowMatrix(e0, 1)
    End Sub

    ''' <summary>
    ''' obfuscatevbnetcode(file): the VB.NET code of the file (or of a text variable) without its
    ''' comments and indentation, its local variables (Dim names) renamed v1, v2 ...; written
    ''' beside the file as name.obf.vb, or shown for a text.
    ''' </summary>
    Private Sub ObfuscateVBNETCode(ByVal a As String)
        Dim src As String = ArgText(a), isFile As Boolean = IO.File.Exists(src)
        Dim code As String = If(isFile, IO.File.ReadAllText(src), src)
        Dim lines As New List(Of String)
        For Each ln As String In code.Replace(vbCr, "").Split(CChar(vbLf))
            ' A quote starts a comment only outside a string literal.
            Dim inStr As Boolean = False, cut As Integer = ln.Length
            For i As Integer = 0 To ln.Length - 1
                If ln(i) = """"c Then inStr = Not inStr
                If ln(i) = "'"c AndAlso Not inStr Then cut = i : Exit For
            Next
            Dim t As String = ln.Substring(0, cut).Trim
            If t <> "" Then lines.Add(t)
        Next
        Dim body As String = String.Join(vbCrLf, lines)
        Dim k As Integer = 0
        For Each m As Match In Regex.Matches(body, "\bDim\s+(\w+)", RegexOptions.IgnoreCase)
            k += 1
            body = Regex.Replace(body, "(?<![.""])\b" & m.Groups(1).Value & "\b", "v" & k.ToString, RegexOptions.IgnoreCase)
        Next
        If isFile Then
            Dim outF As String = IO.Path.ChangeExtension(src, ".obf.vb")
            IO.File.WriteAllText(outF, body)
            DispContant(outF, False)
        Else
            DispContant(body, False)
        End If
    End Sub
End Class
