''' <summary>
''' The rest of the command helpers for the commands starting with d to l (Case_d to Case_l).
''' </summary>
Partial Public Class FormNumber

#Region "G2b helpers"
    ''' <summary>
    ''' Values of the expression f (a symbol name or the text itself) in the variable var at every
    ''' point of xs, through the program's own run-time code (RunCode). One compile per call.
    ''' </summary>
    Private Function G2bEval(ByVal f As String, ByVal var As String, ByVal xs() As Double, ByRef y() As Double) As Boolean
        Dim p As Integer = GetSymIndex(f)
        If p <> -1 Then f = SymValue_(p).ArryValue.Item(0)
        var = If(GetSymIndex(var) <> -1, getSymMatrix(var), var).Trim ' a matrix of the same name is no variable name
        If var = "" Then var = "x"
        Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        Dim sb As New System.Text.StringBuilder
        sb.AppendLine("public function Main() as string")
        sb.AppendLine("dim " & var & " as double")
        sb.AppendLine("dim r_ as new System.Text.StringBuilder")
        sb.Append("for each v_ as double in new double() {")
        sb.Append(String.Join(",", xs.Select(Function(v) v.ToString("R", inv))))
        sb.AppendLine("}")
        sb.AppendLine(var & " = v_")
        sb.AppendLine("r_.Append(CDbl(" & f & ").ToString(""R"", System.Globalization.CultureInfo.InvariantCulture)).Append("";"")")
        sb.AppendLine("next")
        sb.AppendLine("return r_.ToString")
        sb.AppendLine("end function")
        Dim s As String = RunCode(sb.ToString, True)
        If s = "" Then
            DispContant("表达式有误:" & f, False)
            Return False
        End If
        Dim parts() As String = s.TrimEnd(";"c).Split(";"c)
        ReDim y(parts.Length - 1)
        For i As Integer = 0 To parts.Length - 1
            y(i) = Double.Parse(parts(i), inv)
        Next
        Return True
    End Function
    ''' <summary>
    ''' Elements of a matrix argument, or a number, with the shape of the matrix.
    ''' </summary>
    Private Function G2bInt(ByVal s As String, ByVal k As Integer, ByRef v As Integer, ByVal minV As Integer) As Boolean
        Return GetIntFromVar(s, v, k, minV, Integer.MaxValue)
    End Function
    ''' <summary>
    ''' Least squares of a Fourier series of n harmonics with period T: c(k,0) = a_k, c(k,1) = b_k
    ''' (b_0 = 0); sse is the sum of squared residuals.
    ''' </summary>
    Private Function G2bFourierLsq(ByVal x() As Double, ByVal y() As Double, ByVal T As Double, ByVal n As Integer, ByRef c(,) As Double, ByRef sse As Double) As Boolean
        Dim m As Integer = x.Length, w As Double = 2 * Math.PI / T
        Dim a(m - 1, 2 * n) As Double, yv(m - 1, 0) As Double
        For i As Integer = 0 To m - 1
            a(i, 0) = 1 : yv(i, 0) = y(i)
            For k As Integer = 1 To n
                a(i, 2 * k - 1) = Math.Cos(k * w * x(i))
                a(i, 2 * k) = Math.Sin(k * w * x(i))
            Next
        Next
        Dim at(,) As Double = ClassMatrix.TransM(a), inv(,) As Double = Nothing
        If Run_Function.MatrixInv(ClassMatrix.MulM(at, a), inv) = False Then Return False
        Dim p(,) As Double = ClassMatrix.MulM(inv, ClassMatrix.MulM(at, yv))
        ReDim c(n, 1)
        c(0, 0) = p(0, 0)
        For k As Integer = 1 To n
            c(k, 0) = p(2 * k - 1, 0) : c(k, 1) = p(2 * k, 0)
        Next
        Dim f(,) As Double = ClassMatrix.MulM(a, p)
        sse = 0
        For i As Integer = 0 To m - 1 : sse += (f(i, 0) - y(i)) ^ 2 : Next
        Return True
    End Function
#End Region

#Region "Case_d"
    ''' <summary>
    ''' First derivative of f(x) at every element of x0: central differences with steps h, h/2,
    ''' h/4 ... (k levels) and Richardson extrapolation, stopping once two levels agree within err.
    ''' </summary>
    Private Sub DiffFirstOrder(ByVal f As String, ByVal sx As String, ByVal sh As String, ByVal se As String, ByVal sk As String, ByVal name As String)
        Dim x0(,) As Double = Nothing, h As Double, er As Double, k As Integer
        If G2Mat(sx, 2, x0) = False OrElse G2Dbl(sh, 3, h) = False OrElse G2Dbl(se, 4, er) = False Then Exit Sub
        If GetIntFromVar(sk, k, 5, 1, 30) = False Then Exit Sub
        If h <= 0 Then DispContant("第3个参数必须大于0", False) : Exit Sub
        Dim xv() As Double = CopyArry2DTo1D(x0), n As Integer = xv.Length
        Dim pts(n * k * 2 - 1) As Double
        For i As Integer = 0 To n - 1
            For j As Integer = 0 To k - 1
                pts((i * k + j) * 2) = xv(i) + h / 2 ^ j
                pts((i * k + j) * 2 + 1) = xv(i) - h / 2 ^ j
            Next
        Next
        Dim y() As Double = Nothing
        If G2bEval(f, "x", pts, y) = False Then Exit Sub
        Dim r(x0.GetLength(0) - 1, x0.GetLength(1) - 1) As Double, cols As Integer = x0.GetLength(1)
        For i As Integer = 0 To n - 1
            Dim d(k - 1, k - 1) As Double, best As Double
            For j As Integer = 0 To k - 1
                d(j, 0) = (y((i * k + j) * 2) - y((i * k + j) * 2 + 1)) / (2 * h / 2 ^ j)
                For q As Integer = 1 To j
                    d(j, q) = d(j, q - 1) + (d(j, q - 1) - d(j - 1, q - 1)) / (4 ^ q - 1)
                Next
                best = d(j, j)
                If j > 0 AndAlso Math.Abs(d(j, j) - d(j - 1, j - 1)) < er Then Exit For
            Next
            r(i \ cols, i Mod cols) = best
        Next
        ShowMatrix(r, name)
    End Sub
    ''' <summary>
    ''' First (order 1) or second (order 2) derivative of f in the variable var at every element
    ''' of x0 by Ridders' extrapolation: start step h, steps shrinking by 1.4, at most n of them,
    ''' stopping when the error estimate is below err.
    ''' </summary>
    Private Sub DiffOrder(ByVal f As String, ByVal sx As String, ByVal sn As String, ByVal se As String, ByVal var As String, ByVal sh As String, ByVal name As String, ByVal order As Integer)
        Dim x0(,) As Double = Nothing, h As Double, er As Double, n As Integer
        If G2Mat(sx, 2, x0) = False OrElse GetIntFromVar(sn, n, 3, 2, 100) = False Then Exit Sub
        If G2Dbl(se, 4, er) = False OrElse G2Dbl(sh, 6, h) = False Then Exit Sub
        If h <= 0 Then DispContant("第6个参数必须大于0", False) : Exit Sub
        Const con As Double = 1.4
        Dim xv() As Double = CopyArry2DTo1D(x0), m As Integer = xv.Length
        Dim w As Integer = 2 * n + 1
        Dim pts(m * w - 1) As Double
        For i As Integer = 0 To m - 1
            pts(i * w) = xv(i)
            For j As Integer = 0 To n - 1
                pts(i * w + 1 + 2 * j) = xv(i) + h / con ^ j
                pts(i * w + 2 + 2 * j) = xv(i) - h / con ^ j
            Next
        Next
        Dim y() As Double = Nothing
        If G2bEval(f, var, pts, y) = False Then Exit Sub
        Dim cols As Integer = x0.GetLength(1)
        Dim r(x0.GetLength(0) - 1, cols - 1) As Double
        For i As Integer = 0 To m - 1
            Dim a(n - 1, n - 1) As Double, best As Double = Double.MaxValue, ans As Double = Double.NaN
            For j As Integer = 0 To n - 1
                Dim hh As Double = h / con ^ j
                Dim fp As Double = y(i * w + 1 + 2 * j), fm As Double = y(i * w + 2 + 2 * j)
                a(0, j) = If(order = 1, (fp - fm) / (2 * hh), (fp - 2 * y(i * w) + fm) / (hh * hh))
                If j = 0 Then ans = a(0, 0) : Continue For
                Dim fac As Double = con * con
                For q As Integer = 1 To j
                    a(q, j) = (a(q - 1, j) * fac - a(q - 1, j - 1)) / (fac - 1)
                    fac *= con * con
                    Dim errt As Double = Math.Max(Math.Abs(a(q, j) - a(q - 1, j)), Math.Abs(a(q, j) - a(q - 1, j - 1)))
                    If errt <= best Then best = errt : ans = a(q, j)
                Next
                If best < er OrElse Math.Abs(a(j, j) - a(j - 1, j - 1)) >= 2 * best Then Exit For
            Next
            r(i \ cols, i Mod cols) = ans
        Next
        ShowMatrix(r, name)
    End Sub
    ''' <summary>
    ''' The Dirac delta at the elements of x. With a = b it is the delta at a: +inf where |x - a|
    ''' is at most tol, 0 elsewhere. With a &lt; b it is the unit-area pulse on [a, b] that tends to
    ''' it: 1/(b - a) inside, 0 outside.
    ''' </summary>
    Private Sub DiracDelta(ByVal sx As String, ByVal sa As String, ByVal sb As String, ByVal st As String, ByVal name As String)
        Dim x(,) As Double = Nothing, a As Double, b As Double, tol As Double
        If G2Mat(sx, 1, x) = False OrElse G2Dbl(sa, 2, a) = False OrElse G2Dbl(sb, 3, b) = False OrElse G2Dbl(st, 4, tol) = False Then Exit Sub
        If b < a Then DispContant("第3个参数不能小于第2个参数", False) : Exit Sub
        Dim r(x.GetLength(0) - 1, x.GetLength(1) - 1) As Double
        For i As Integer = 0 To x.GetLength(0) - 1
            For j As Integer = 0 To x.GetLength(1) - 1
                If b = a Then
                    r(i, j) = If(Math.Abs(x(i, j) - a) <= tol, Double.PositiveInfinity, 0)
                Else
                    r(i, j) = If(x(i, j) >= a AndAlso x(i, j) <= b, 1 / (b - a), 0)
                End If
            Next
        Next
        ShowMatrix(r, name)
    End Sub
    ''' <summary>
    ''' Displacement at (x, z) and time t of the waves from a vertical harmonic point force
    ''' F sin(2 pi f t) at the origin of an elastic solid (P speed vp, S speed vs, density rho),
    ''' by the far-field terms of Stokes' solution: U the horizontal part, V the vertical part.
    ''' Each wave is zero before it arrives.
    ''' </summary>
    Private Sub DynamicWavePropagation(ByVal sx As String, ByVal sz As String, ByVal st As String, ByVal sf As String, ByVal svp As String, ByVal svs As String, ByVal srho As String, ByVal sfr As String, ByVal name As String, ByVal isU As Boolean)
        Dim v(3)(,) As Double, s() As String = {sx, sz, st, sf}
        Dim vp As Double, vs As Double, rho As Double, fr As Double
        For k As Integer = 0 To 3
            If G2Mat(s(k), k + 1, v(k)) = False Then Exit Sub
        Next
        If G2Dbl(svp, 5, vp) = False OrElse G2Dbl(svs, 6, vs) = False OrElse G2Dbl(srho, 7, rho) = False OrElse G2Dbl(sfr, 8, fr) = False Then Exit Sub
        Dim big As Integer = 0
        For k As Integer = 1 To 3
            If v(k).Length > v(big).Length Then big = k
        Next
        For k As Integer = 0 To 3
            If v(k).Length <> 1 AndAlso v(k).Length <> v(big).Length Then DispContant("第" & (k + 1).ToString & "个参数维度不一致", False) : Exit Sub
        Next
        Dim cols As Integer = v(big).GetLength(1)
        Dim r(v(big).GetLength(0) - 1, cols - 1) As Double
        For i As Integer = 0 To v(big).Length - 1
            Dim e(3) As Double
            For k As Integer = 0 To 3
                e(k) = If(v(k).Length = 1, v(k)(0, 0), v(k)(i \ cols, i Mod cols))
            Next
            Dim dist As Double = Math.Sqrt(e(0) * e(0) + e(1) * e(1))
            Dim gx As Double = e(0) / dist, gz As Double = e(1) / dist
            Dim tp As Double = e(2) - dist / vp, ts As Double = e(2) - dist / vs
            Dim sp As Double = If(tp >= 0, e(3) * Math.Sin(2 * Math.PI * fr * tp), 0) / (vp * vp)
            Dim ss As Double = If(ts >= 0, e(3) * Math.Sin(2 * Math.PI * fr * ts), 0) / (vs * vs)
            Dim u As Double
            If isU Then u = gx * gz * (sp - ss) Else u = gz * gz * sp + (1 - gz * gz) * ss
            r(i \ cols, i Mod cols) = u / (4 * Math.PI * rho * dist)
        Next
        ShowMatrix(r, name)
    End Sub
    ''' <summary>
    ''' Orthonormal Haar wavelet transform over the given number of levels: type -1 treats the
    ''' data as one vector, type 1 transforms a matrix in two dimensions (rows, then columns, on
    ''' the shrinking low-pass block).
    ''' </summary>
    Private Sub WaveletTransform(ByVal sx As String, ByVal sl As String, ByVal type_ As Integer)
        Dim x(,) As Double = Nothing, lv As Integer
        If G2Mat(sx, 1, x) = False OrElse GetIntFromVar(sl, lv, 2, 1, 30) = False Then Exit Sub
        Dim rows As Integer = x.GetLength(0), cols As Integer = x.GetLength(1)
        Dim p As Integer = 1 << lv
        Dim haar As Action(Of Double(), Integer) = Sub(a() As Double, len As Integer)
                                                      Dim t(len - 1) As Double
                                                      For q As Integer = 0 To len \ 2 - 1
                                                          t(q) = (a(2 * q) + a(2 * q + 1)) / Math.Sqrt(2)
                                                          t(len \ 2 + q) = (a(2 * q) - a(2 * q + 1)) / Math.Sqrt(2)
                                                      Next
                                                      Array.Copy(t, a, len)
                                                  End Sub
        If type_ = -1 Then
            Dim v() As Double = CopyArry2DTo1D(x)
            If v.Length Mod p <> 0 Then DispContant("数据个数必须能被2^" & lv.ToString & "整除", False) : Exit Sub
            Dim len As Integer = v.Length
            For k As Integer = 1 To lv
                haar(v, len) : len \= 2
            Next
            Dim r(rows - 1, cols - 1) As Double
            For i As Integer = 0 To v.Length - 1 : r(i \ cols, i Mod cols) = v(i) : Next
            ShowMatrix(r, 0)
        Else
            If rows Mod p <> 0 OrElse cols Mod p <> 0 Then DispContant("矩阵的行数与列数必须能被2^" & lv.ToString & "整除", False) : Exit Sub
            Dim r(,) As Double = x.Clone
            Dim lr As Integer = rows, lc As Integer = cols
            For k As Integer = 1 To lv
                For i As Integer = 0 To lr - 1
                    Dim a(lc - 1) As Double
                    For j As Integer = 0 To lc - 1 : a(j) = r(i, j) : Next
                    haar(a, lc)
                    For j As Integer = 0 To lc - 1 : r(i, j) = a(j) : Next
                Next
                For j As Integer = 0 To lc - 1
                    Dim a(lr - 1) As Double
                    For i As Integer = 0 To lr - 1 : a(i) = r(i, j) : Next
                    haar(a, lr)
                    For i As Integer = 0 To lr - 1 : r(i, j) = a(i) : Next
                Next
                lr \= 2 : lc \= 2
            Next
            ShowMatrix(r, 0)
        End If
    End Sub
    ''' <summary>
    ''' Rolls dice: die([count], [faces]), default one six-faced die; a 1 x count row of results.
    ''' </summary>
    Private Sub die(ByVal arry() As String, ByRef e As KeyEventArgs)
        Dim cnt As Integer = 1, faces As Integer = 6
        If arry IsNot Nothing AndAlso arry.Length > 0 AndAlso arry(0) <> "" Then
            If GetIntFromVar(arry(0), cnt, 1, 1, 1000000) = False Then Exit Sub
            If arry.Length > 1 AndAlso GetIntFromVar(arry(1), faces, 2, 2, Integer.MaxValue - 1) = False Then Exit Sub
        End If
        Dim rnd As New Random
        Dim r(0, cnt - 1) As Double
        For i As Integer = 0 To cnt - 1 : r(0, i) = rnd.Next(1, faces + 1) : Next
        ShowMatrix(r, 0)
    End Sub
    ''' <summary>
    ''' Starts a download of the URLs in urls (a symbol vector, or one URL) into the folder dir
    ''' (default "DownLoad" beside the program) on threads threads (default 4). The downloader is
    ''' kept in Names(0) for DownLoadInfo; show "0" hides the progress lines.
    ''' </summary>
    Private Sub DownLoadFile(ByVal urls As String, ByVal dir As String, ByVal threads As String, ByVal show As String)
        Dim lst As New ArrayList
        Dim i As Integer = GetSymIndex(urls)
        If i <> -1 Then lst.AddRange(SymValue_(i).ArryValue) Else lst.Add(urls)
        dir = GetStringFromVar(dir)
        If dir = "" Then dir = ApplicationDirectoryName & "DownLoad"
        Dim n As Integer = 4
        If threads <> "" AndAlso GetIntFromVar(threads, n, 3, 1, 16) = False Then Exit Sub
        Dim d As New ClassDownLoad
        If d.Run(lst, dir, n, If(getSymMatrix(show) = "0", Nothing, Me)) = False Then
            DispContant("下载失败,请检查网址与目录:" & dir, False)
            Exit Sub
        End If
        ShowObject(d, 0)
    End Sub
    ''' <summary>
    ''' For a downloader made by DownLoadFile: mode 0 shows [queued, succeeded, failed] (and the
    ''' failed URLs in Names(1)), 1 pauses it, 2 continues it.
    ''' </summary>
    Private Sub DownLoadInfo(ByVal obj As String, ByVal mode As Integer)
        Dim i As Integer = GetObjIndex(obj)
        If i = -1 OrElse TypeOf ObjVar_(i).Value IsNot ClassDownLoad Then DispContant("第1个参数必须为下载对象", False) : Exit Sub
        Dim d As ClassDownLoad = ObjVar_(i).Value
        Select Case mode
            Case 0
                Dim ok As Integer, bad As Integer, sum As Integer
                d.GetInfo(ok, bad, sum)
                Dim r(,) As Double = {{sum, ok, bad}}
                ShowMatrix(r, 0)
                If Names.Length > 1 Then
                    Dim ar As New ArrayList
                    d.GetFailedUrl(ar)
                    Dim k As Integer = SymIndex(Names(1))
                    SymValue_.Item(k).ArryValue = ar
                    DispSymVector(k)
                End If
            Case 1 : d.StopRun()
            Case Else : d.ContinueRun()
        End Select
    End Sub
#End Region

#Region "Case_e"
    ''' <summary>
    ''' Excel files through the program's own writer ClassExcel: 0 create file, 1 close (finish
    ''' the file), 2 write a matrix, 3 a symbol vector along a row, 4 down a column, starting at
    ''' the 1-based row and column (row, col).
    ''' </summary>
    Private Sub ExcelFun(ByVal row As String, ByVal col As String, ByVal v As String, ByVal obj As String, ByVal Explain As Byte)
        If Explain = 0 Then
            Try
                ShowObject(New ClassExcel(GetStringFromVar(v)), 0)
            Catch ex As Exception
                DispContant("创建文件失败:" & ex.Message, False)
            End Try
            Exit Sub
        End If
        Dim i As Integer = GetObjIndex(obj)
        If i = -1 OrElse TypeOf ObjVar_(i).Value IsNot ClassExcel Then DispContant("第1个参数必须为Excel对象", False) : Exit Sub
        Dim xls As ClassExcel = ObjVar_(i).Value
        If Explain = 1 Then
            xls.Close()
            DeleteObj(i)
            Exit Sub
        End If
        Dim r As Integer, c As Integer
        If GetIntFromVar(row, r, 3, 1, 32767) = False OrElse GetIntFromVar(col, c, 4, 1, 32767) = False Then Exit Sub
        Dim ok As Boolean
        If Explain = 2 Then
            Dim m(,) As Double = Nothing
            If G2Mat(v, 2, m) = False Then Exit Sub
            ok = xls.WriteMatrix(r - 1, c - 1, m)
        Else
            Dim k As Integer = GetSymIndex(v)
            If k = -1 Then DispContant("第2个参数必须为符号变量", False) : Exit Sub
            If Explain = 3 Then
                ok = xls.WriteStringRow(r - 1, c - 1, SymValue_(k).ArryValue)
            Else
                ok = xls.WriteStringCol(r - 1, c - 1, SymValue_(k).ArryValue)
            End If
        End If
        If Not ok Then DispContant("写入范围超出", False)
    End Sub
    ''' <summary>
    ''' A two-argument function whose second argument may be left out: then the first argument is
    ''' the parameter and the amplitude is pi/2 (the complete integral).
    ''' </summary>
    Private Sub twoParamFun2(ByVal a As String, ByVal b As String, ByVal tp As APIFunType_E)
        If b = "" Then
            TwoParamFun((Math.PI / 2).ToString("R"), a, tp)
        Else
            TwoParamFun(a, b, tp)
        End If
    End Sub
#End Region

#Region "Case_f"
    ''' <summary>
    ''' Text file to matrix: cells split at sep (default blanks, tabs, commas and semicolons), the
    ''' first skip lines left out, at most maxRows rows read. A missing or unreadable cell is NaN.
    ''' </summary>
    Private Sub FileData(ByVal f As String, ByVal sep As String, ByVal skip As String, ByVal maxRows As String)
        f = GetStringFromVar(f)
        If Not IO.File.Exists(f) Then DispContant("文件不存在:" & f, False) : Exit Sub
        sep = GetStringFromVar(sep)
        Dim sk As Integer = 0, mr As Integer = Integer.MaxValue
        If skip <> "" AndAlso GetIntFromVar(skip, sk, 3, 0, Integer.MaxValue) = False Then Exit Sub
        If maxRows <> "" AndAlso GetIntFromVar(maxRows, mr, 4, 1, Integer.MaxValue) = False Then Exit Sub
        Dim seps() As Char = If(sep = "", {" "c, ControlChars.Tab, ","c, ";"c}, sep.ToCharArray)
        Dim rows As New List(Of String())
        For Each line As String In IO.File.ReadLines(f).Skip(sk)
            If rows.Count >= mr Then Exit For
            If line.Trim = "" Then Continue For
            rows.Add(If(sep = "", line.Split(seps, StringSplitOptions.RemoveEmptyEntries), line.Split(seps)))
        Next
        If rows.Count = 0 Then DispContant("文件中没有数据", False) : Exit Sub
        Dim cols As Integer = rows.Max(Function(r) r.Length)
        Dim m(rows.Count - 1, cols - 1) As Double
        For i As Integer = 0 To rows.Count - 1
            For j As Integer = 0 To cols - 1
                If j >= rows(i).Length OrElse Not Double.TryParse(rows(i)(j).Trim, m(i, j)) Then m(i, j) = Double.NaN
            Next
        Next
        ShowMatrix(m, 0)
    End Sub
    ''' <summary>
    ''' Interlaces text files (a symbol vector or a ';'-separated list): k lines from each file in
    ''' turn, after leaving out the first skip lines of each. With sep given, the lines of one turn
    ''' are joined side by side with sep. The result goes to outF (default the first file with
    ''' "_interlace" added); its path is shown.
    ''' </summary>
    Private Sub FileInterlace(ByVal files As String, ByVal outF As String, ByVal sk As String, ByVal skip As String, ByVal sep As String)
        Dim lst As New List(Of String)
        Dim i As Integer = GetSymIndex(files)
        If i <> -1 Then
            For Each s As Object In SymValue_(i).ArryValue : lst.Add(s.ToString) : Next
        Else
            lst.AddRange(files.Split(";"c))
        End If
        For Each s As String In lst
            If Not IO.File.Exists(s) Then DispContant("文件不存在:" & s, False) : Exit Sub
        Next
        Dim k As Integer = 1, sn As Integer = 0
        If sk <> "" AndAlso GetIntFromVar(sk, k, 3, 1, Integer.MaxValue) = False Then Exit Sub
        If skip <> "" AndAlso GetIntFromVar(skip, sn, 4, 0, Integer.MaxValue) = False Then Exit Sub
        outF = GetStringFromVar(outF)
        If outF = "" Then outF = IO.Path.Combine(IO.Path.GetDirectoryName(IO.Path.GetFullPath(lst(0))), IO.Path.GetFileNameWithoutExtension(lst(0)) & "_interlace" & IO.Path.GetExtension(lst(0)))
        sep = GetStringFromVar(sep)
        Dim txt As New List(Of String())
        For Each s As String In lst : txt.Add(IO.File.ReadAllLines(s).Skip(sn).ToArray) : Next
        Dim sb As New System.Text.StringBuilder
        Dim pos As Integer = 0
        Do While txt.Any(Function(t) pos < t.Length)
            If sep = "" Then
                For Each t As String() In txt
                    For q As Integer = pos To Math.Min(pos + k, t.Length) - 1 : sb.AppendLine(t(q)) : Next
                Next
            Else
                For q As Integer = pos To pos + k - 1
                    Dim qq As Integer = q
                    sb.AppendLine(String.Join(sep, txt.Select(Function(t) If(qq < t.Length, t(qq), ""))))
                Next
            End If
            pos += k
        Loop
        Try
            IO.File.WriteAllText(outF, sb.ToString)
            G2ShowStr(IO.Path.GetFullPath(outF), Names(0))
        Catch ex As Exception
            DispContant("写出失败:" & ex.Message, False)
        End Try
    End Sub
    ''' <summary>
    ''' Renames the files of a symbol vector (or of a folder) with numbers from start; name "^"
    ''' keeps each file's own name; left "0" puts the number before the name.
    ''' </summary>
    Private Sub FileBatchName(ByVal files As String, ByVal start As String, ByVal name As String, ByVal left As String)
        Dim ar As New ArrayList
        Dim i As Integer = GetSymIndex(files)
        If i <> -1 Then
            ar.AddRange(SymValue_(i).ArryValue)
        ElseIf IO.Directory.Exists(files) Then
            ar.AddRange(IO.Directory.GetFiles(files))
        Else
            DispContant("第1个参数必须为文件列表或目录", False) : Exit Sub
        End If
        Dim st As Integer = 1
        If start <> "" AndAlso GetIntFromVar(start, st, 2, 0, Integer.MaxValue) = False Then Exit Sub
        name = GetStringFromVar(name)
        If name = "" Then name = "^"
        Try
            ModuleFun.FileBatchName(ar, st, name, getSymMatrix(left) <> "0")
        Catch ex As Exception
            DispContant("重命名失败:" & ex.Message, False)
        End Try
    End Sub
    ''' <summary>
    ''' Fourier series of f(var) on [a, b] with n harmonics, by Simpson's rule: row k holds a_k and
    ''' b_k of f = a_0 + sum a_k cos(k w x) + b_k sin(k w x), w = 2 pi / (b - a).
    ''' </summary>
    Private Sub Fourier(ByVal f As String, ByVal sn As String, ByVal sa As String, ByVal sb As String, ByVal var As String, ByVal name As String)
        Dim n As Integer, a As Double, b As Double
        If GetIntFromVar(sn, n, 2, 0, 10000) = False OrElse G2Dbl(sa, 3, a) = False OrElse G2Dbl(sb, 4, b) = False Then Exit Sub
        If b <= a Then DispContant("积分区间有误", False) : Exit Sub
        Dim m As Integer = Math.Max(400, 40 * n)
        Dim xs(m) As Double, hs As Double = (b - a) / m
        For i As Integer = 0 To m : xs(i) = a + i * hs : Next
        Dim y() As Double = Nothing
        If G2bEval(f, var, xs, y) = False Then Exit Sub
        Dim w As Double = 2 * Math.PI / (b - a)
        Dim r(n, 1) As Double
        For k As Integer = 0 To n
            Dim sc As Double = 0, ss As Double = 0
            For i As Integer = 0 To m
                Dim c As Double = If(i = 0 OrElse i = m, 1, If(i Mod 2 = 1, 4, 2))
                sc += c * y(i) * Math.Cos(k * w * xs(i))
                ss += c * y(i) * Math.Sin(k * w * xs(i))
            Next
            sc *= hs / 3 * 2 / (b - a) : ss *= hs / 3 * 2 / (b - a)
            r(k, 0) = If(k = 0, sc / 2, sc) : r(k, 1) = If(k = 0, 0, ss)
        Next
        ShowMatrix(r, name)
    End Sub
    ''' <summary>
    ''' Least-squares Fourier series of n harmonics with period T through the points (x, y).
    ''' </summary>
    Private Sub FourierSeriesFit(ByVal sx As String, ByVal sy As String, ByVal sT As String, ByVal sn As String, ByVal name As String)
        Dim x() As Double = Nothing, y() As Double = Nothing, T As Double, n As Integer
        If G2Vec(sx, 1, x) = False OrElse G2Vec(sy, 2, y) = False OrElse G2Dbl(sT, 3, T) = False Then Exit Sub
        If GetIntFromVar(sn, n, 4, 1, 1000) = False Then Exit Sub
        If x.Length <> y.Length Then DispContant("第1,2个参数维度不一致", False) : Exit Sub
        If x.Length < 2 * n + 1 Then DispContant("数据点数至少为" & (2 * n + 1).ToString, False) : Exit Sub
        If T <= 0 Then DispContant("第3个参数必须大于0", False) : Exit Sub
        Dim c(,) As Double = Nothing, sse As Double
        If G2bFourierLsq(x, y, T, n, c, sse) = False Then DispContant("方程奇异,无法拟合", False) : Exit Sub
        ShowMatrix(c, name)
    End Sub
    ''' <summary>
    ''' Fourier series fit with an unknown period: a genetic algorithm searches the period in
    ''' [Tmin, Tmax] (population pop, at most gens generations, stop when the squared error is below
    ''' err; seed 0 seeds from the clock), each period fitted by least squares. The coefficients go
    ''' to Names(0) and the period to Names(1).
    ''' </summary>
    Private Sub FourierFitGA(ByVal sx As String, ByVal sy As String, ByVal sn As String, ByVal sT0 As String, ByVal sT1 As String, ByVal sSeed As String, ByVal sPop As String, ByVal sGen As String, ByVal se As String)
        Dim x() As Double = Nothing, y() As Double = Nothing, n As Integer, t0 As Double, t1 As Double
        Dim seed As Integer, pop As Integer, gens As Integer, er As Double
        If G2Vec(sx, 1, x) = False OrElse G2Vec(sy, 2, y) = False OrElse GetIntFromVar(sn, n, 3, 1, 1000) = False Then Exit Sub
        If G2Dbl(sT0, 4, t0) = False OrElse G2Dbl(sT1, 5, t1) = False OrElse GetIntFromVar(sSeed, seed, 6, 0, Integer.MaxValue) = False Then Exit Sub
        If GetIntFromVar(sPop, pop, 7, 4, 100000) = False OrElse GetIntFromVar(sGen, gens, 8, 1, Integer.MaxValue) = False OrElse G2Dbl(se, 9, er) = False Then Exit Sub
        If x.Length <> y.Length Then DispContant("第1,2个参数维度不一致", False) : Exit Sub
        If x.Length < 2 * n + 1 Then DispContant("数据点数至少为" & (2 * n + 1).ToString, False) : Exit Sub
        If t0 <= 0 OrElse t1 < t0 Then DispContant("周期范围有误", False) : Exit Sub
        Dim rnd As Random = If(seed = 0, New Random, New Random(seed))
        Dim fit As Func(Of Double, Double) = Function(T As Double)
                                                 Dim c(,) As Double = Nothing, s As Double
                                                 If G2bFourierLsq(x, y, T, n, c, s) = False Then Return Double.MaxValue
                                                 Return s
                                             End Function
        Dim ps(pop - 1) As Double, fs(pop - 1) As Double
        For i As Integer = 0 To pop - 1 : ps(i) = t0 + rnd.NextDouble * (t1 - t0) : fs(i) = fit(ps(i)) : Next
        Dim bi As Integer = Array.IndexOf(fs, fs.Min)
        Dim bestT As Double = ps(bi), bestF As Double = fs(bi)
        For g As Integer = 1 To gens
            If bestF < er Then Exit For
            Dim np(pop - 1) As Double
            np(0) = bestT
            For i As Integer = 1 To pop - 1
                Dim a As Integer = rnd.Next(pop), b As Integer = rnd.Next(pop)
                Dim p1 As Double = If(fs(a) < fs(b), ps(a), ps(b))
                a = rnd.Next(pop) : b = rnd.Next(pop)
                Dim p2 As Double = If(fs(a) < fs(b), ps(a), ps(b))
                Dim c As Double = p1 + (rnd.NextDouble * 1.5 - 0.25) * (p2 - p1)
                If rnd.NextDouble < 0.1 Then c += (rnd.NextDouble - 0.5) * 0.1 * (t1 - t0)
                np(i) = Math.Min(t1, Math.Max(t0, c))
            Next
            ps = np
            For i As Integer = 0 To pop - 1
                fs(i) = fit(ps(i))
                If fs(i) < bestF Then bestF = fs(i) : bestT = ps(i)
            Next
        Next
        Dim cf(,) As Double = Nothing
        G2bFourierLsq(x, y, bestT, n, cf, bestF)
        ShowMatrix(cf, 0)
        ShowMatrix(bestT, 1)
    End Sub
    ''' <summary>
    ''' IFS fractal: A holds one affine map per row and the map's weight in the last column (7
    ''' columns for the plane, 13 for space), n points from the start (x0, y0, z0), each after
    ''' loop random maps. The coordinates go to Names(0), Names(1) (and Names(2)).
    ''' </summary>
    Private Sub FractalIFS(ByVal sa As String, ByVal sn As String, ByVal sx As String, ByVal sy As String, ByVal sz As String, ByVal sl As String)
        Dim a(,) As Double = Nothing, n As Integer, lp As Integer, x0 As Double, y0 As Double, z0 As Double
        If G2Mat(sa, 1, a) = False Then Exit Sub
        Dim c As Integer = a.GetLength(1)
        If c <> 7 AndAlso c <> 13 Then DispContant("第1个变量必须为列数为7或者13的矩阵变量", False) : Exit Sub
        If GetIntFromVar(sn, n, 2, 1, Integer.MaxValue) = False OrElse G2Dbl(sx, 3, x0) = False OrElse G2Dbl(sy, 4, y0) = False Then Exit Sub
        If G2Dbl(sz, 5, z0) = False OrElse GetIntFromVar(sl, lp, 6, 1, Integer.MaxValue) = False Then Exit Sub
        Dim m As Integer = a.GetLength(0)
        Dim maps(m - 1, c - 2) As Double, p(m - 1) As Double, sum As Double
        For i As Integer = 0 To m - 1
            If a(i, c - 1) < 0 Then DispContant("权重不能为负", False) : Exit Sub
            sum += a(i, c - 1)
            For j As Integer = 0 To c - 2 : maps(i, j) = a(i, j) : Next
        Next
        If sum <= 0 Then DispContant("权重之和必须大于0", False) : Exit Sub
        G2bIFS(maps, Enumerable.Range(0, m).Select(Function(i) a(i, c - 1)).ToArray, n, {x0, y0, z0}, lp)
    End Sub
    ''' <summary>
    ''' IFS fractal with the map probabilities taken from the maps themselves, in proportion to
    ''' the area (volume) factor |det| of each map (at least 1% of the total): A has 6 or 12
    ''' columns; n points (default 100000) from x0 (default 0.12) in every coordinate, each after
    ''' loop maps (default 1).
    ''' </summary>
    Private Sub FractalIFSvar(ByVal sa As String, ByVal sn As String, ByVal sx As String, ByVal sl As String)
        Dim a(,) As Double = Nothing, n As Integer = 100000, lp As Integer = 1, x0 As Double = 0.12
        If G2Mat(sa, 1, a) = False Then Exit Sub
        Dim c As Integer = a.GetLength(1), m As Integer = a.GetLength(0)
        If c <> 6 AndAlso c <> 12 Then DispContant("第1个变量必须为列数为6或者12的矩阵变量", False) : Exit Sub
        If sn <> "" AndAlso GetIntFromVar(sn, n, 2, 1, Integer.MaxValue) = False Then Exit Sub
        If sx <> "" AndAlso G2Dbl(sx, 3, x0) = False Then Exit Sub
        If sl <> "" AndAlso GetIntFromVar(sl, lp, 4, 1, Integer.MaxValue) = False Then Exit Sub
        Dim w(m - 1) As Double
        For i As Integer = 0 To m - 1
            If c = 6 Then
                w(i) = Math.Abs(a(i, 0) * a(i, 3) - a(i, 1) * a(i, 2))
            Else
                w(i) = Math.Abs(a(i, 0) * (a(i, 4) * a(i, 8) - a(i, 5) * a(i, 7)) - a(i, 1) * (a(i, 3) * a(i, 8) - a(i, 5) * a(i, 6)) + a(i, 2) * (a(i, 3) * a(i, 7) - a(i, 4) * a(i, 6)))
            End If
        Next
        Dim tot As Double = w.Sum
        For i As Integer = 0 To m - 1 : w(i) = Math.Max(w(i), 0.01 * tot) : Next
        If w.Sum = 0 Then w = Enumerable.Repeat(1.0, m).ToArray
        G2bIFS(a, w, n, {x0, x0, x0}, lp)
    End Sub
    Private Sub G2bIFS(ByVal maps(,) As Double, ByVal w() As Double, ByVal n As Integer, ByVal start() As Double, ByVal lp As Integer)
        Dim m As Integer = w.Length, d As Integer = If(maps.GetLength(1) = 6, 2, 3)
        Dim p(m - 1) As Double, tot As Double = w.Sum, acc As Double
        For i As Integer = 0 To m - 1 : acc += w(i) / tot : p(i) = acc : Next
        p(m - 1) = 1
        Dim xyz(n - 1, d - 1) As Double
        For j As Integer = 0 To d - 1 : xyz(0, j) = start(j) : Next
        Run_Function.FractalIFS(maps, p, lp, xyz)
        For j As Integer = 0 To d - 1
            Dim col(n - 1, 0) As Double
            For i As Integer = 0 To n - 1 : col(i, 0) = xyz(i, j) : Next
            ShowMatrix(col, j)
        Next
    End Sub
    ''' <summary>
    ''' Fuzzy sets given as membership vectors. op 3: fuzziness of a (type 0 Hamming, 1 Euclid, 2
    ''' entropy). op 1: distance of a and b of order p (type), relative when rel is "1". op 2:
    ''' closeness of a and b (type 1 Hamming, 2 Euclid, 3 min/max, 4 min/mean, 5 lattice).
    ''' </summary>
    Private Sub FuzzyRun(ByVal sa As String, ByVal sb As String, ByVal rel As String, ByVal tp As String, ByVal op As Integer, ByVal name As String)
        Dim a() As Double = Nothing, b() As Double = Nothing, t As Double
        If G2Vec(sa, 1, a) = False OrElse G2Dbl(tp, If(op = 1 AndAlso rel <> "", 4, If(op = 3, 2, 3)), t) = False Then Exit Sub
        If a.Any(Function(v) v < 0 OrElse v > 1) Then DispContant("第1个参数的隶属度必须在[0,1]之间", False) : Exit Sub
        Dim n As Integer = a.Length, r As Double
        If op <> 3 Then
            If G2Vec(sb, 2, b) = False Then Exit Sub
            If b.Any(Function(v) v < 0 OrElse v > 1) Then DispContant("第2个参数的隶属度必须在[0,1]之间", False) : Exit Sub
            If b.Length <> n Then DispContant("第1,2个参数维度不一致", False) : Exit Sub
        End If
        Select Case op
            Case 3
                Select Case CInt(t)
                    Case 0 : r = 2 / n * a.Sum(Function(v) Math.Abs(v - If(v >= 0.5, 1, 0)))
                    Case 1 : r = 2 / Math.Sqrt(n) * Math.Sqrt(a.Sum(Function(v) (v - If(v >= 0.5, 1, 0)) ^ 2))
                    Case 2 : r = a.Sum(Function(v) If(v <= 0 OrElse v >= 1, 0, -v * Math.Log(v) - (1 - v) * Math.Log(1 - v))) / (n * Math.Log(2))
                    Case Else : DispContant("第2个参数只能为0,1,2", False) : Exit Sub
                End Select
            Case 1
                If t <= 0 Then DispContant("距离的阶数必须大于0", False) : Exit Sub
                For i As Integer = 0 To n - 1 : r += Math.Abs(a(i) - b(i)) ^ t : Next
                If getSymMatrix(rel) = "1" Then r /= n
                r = r ^ (1 / t)
            Case Else
                Dim smin As Double = 0, smax As Double = 0, sab As Double = 0, d1 As Double = 0, d2 As Double = 0
                Dim inner As Double = 0, outer As Double = 1
                For i As Integer = 0 To n - 1
                    smin += Math.Min(a(i), b(i)) : smax += Math.Max(a(i), b(i)) : sab += a(i) + b(i)
                    d1 += Math.Abs(a(i) - b(i)) : d2 += (a(i) - b(i)) ^ 2
                    inner = Math.Max(inner, Math.Min(a(i), b(i))) : outer = Math.Min(outer, Math.Max(a(i), b(i)))
                Next
                Select Case CInt(t)
                    Case 1 : r = 1 - d1 / n
                    Case 2 : r = 1 - Math.Sqrt(d2 / n)
                    Case 3 : r = If(smax = 0, 1, smin / smax)
                    Case 4 : r = If(sab = 0, 1, 2 * smin / sab)
                    Case 5 : r = (inner + 1 - outer) / 2
                    Case Else : DispContant("贴近度类型只能为1-5", False) : Exit Sub
                End Select
        End Select
        ShowMatrix(r, name)
    End Sub
#End Region

#Region "Case_g"
    ''' <summary>
    ''' Gamma(x + a) / Gamma(x + b) at every element of x, through the logarithms of Gamma where
    ''' both arguments are positive.
    ''' </summary>
    Private Sub GammaDiv(ByVal sx As String, ByVal sa As String, ByVal sb As String)
        Dim x(,) As Double = Nothing, a As Double, b As Double
        If G2Mat(sx, 1, x) = False OrElse G2Dbl(sa, 2, a) = False OrElse G2Dbl(sb, 3, b) = False Then Exit Sub
        Dim r(x.GetLength(0) - 1, x.GetLength(1) - 1) As Double
        For i As Integer = 0 To x.GetLength(0) - 1
            For j As Integer = 0 To x.GetLength(1) - 1
                Dim p As Double = x(i, j) + a, q As Double = x(i, j) + b
                If p > 0 AndAlso q > 0 Then
                    r(i, j) = Math.Exp(math_lngamma(p) - math_lngamma(q))
                Else
                    r(i, j) = math_gamma(p) / math_gamma(q)
                End If
            Next
        Next
        ShowMatrix(r, 0)
    End Sub
    ''' <summary>
    ''' Gauss curve y = a exp(-(x - b)^2 / (2 c^2)) through the points whose y is above ymin
    ''' (default 0), by weighted least squares on ln y (weights y^2); the row [a b c] goes to name.
    ''' </summary>
    Private Sub GaussFit(ByVal sx As String, ByVal sy As String, ByVal smin As String, ByVal name As String)
        Dim x() As Double = Nothing, y() As Double = Nothing, ymin As Double = 0
        If G2Vec(sx, 1, x) = False OrElse G2Vec(sy, 2, y) = False Then Exit Sub
        If smin <> "" AndAlso G2Dbl(smin, 3, ymin) = False Then Exit Sub
        If x.Length <> y.Length Then DispContant("第1,2个参数维度不一致", False) : Exit Sub
        ymin = Math.Max(ymin, 0)
        Dim s(2, 2) As Double, rv(2, 0) As Double, cnt As Integer
        For i As Integer = 0 To x.Length - 1
            If y(i) <= ymin Then Continue For
            cnt += 1
            Dim w As Double = y(i) * y(i), pw() As Double = {1, x(i), x(i) * x(i)}
            For r As Integer = 0 To 2
                For q As Integer = 0 To 2 : s(r, q) += w * pw(r) * pw(q) : Next
                rv(r, 0) += w * pw(r) * Math.Log(y(i))
            Next
        Next
        If cnt < 3 Then DispContant("有效数据点至少需要3个", False) : Exit Sub
        Dim inv(,) As Double = Nothing
        If Run_Function.MatrixInv(s, inv) = False Then DispContant("方程奇异,无法拟合", False) : Exit Sub
        Dim p(,) As Double = ClassMatrix.MulM(inv, rv)
        If p(2, 0) >= 0 Then DispContant("数据不满足高斯分布", False) : Exit Sub
        Dim b As Double = -p(1, 0) / (2 * p(2, 0))
        Dim c As Double = Math.Sqrt(-1 / (2 * p(2, 0)))
        Dim res(,) As Double = {{Math.Exp(p(0, 0) - p(1, 0) * p(1, 0) / (4 * p(2, 0))), b, c}}
        ShowMatrix(res, name)
    End Sub
    ''' <summary>
    ''' Distance between two lines, each given by two points (a 2 x 2 or 2 x 3 matrix, one point
    ''' per row): 0 for crossing plane lines, the gap for parallel ones, the common-normal length
    ''' for skew lines in space.
    ''' </summary>
    Private Sub GeoLineDistance(ByVal s1 As String, ByVal s2 As String)
        Dim l(1)(,) As Double, s() As String = {s1, s2}
        Dim p(1)() As Double, d(1)() As Double
        For k As Integer = 0 To 1
            If G2Mat(s(k), k + 1, l(k)) = False Then Exit Sub
            Dim dim_ As Integer = l(k).GetLength(1)
            If l(k).GetLength(0) <> 2 OrElse (dim_ <> 2 AndAlso dim_ <> 3) Then DispContant("第" & (k + 1).ToString & "个参数必须为2x2或2x3的矩阵", False) : Exit Sub
            p(k) = {l(k)(0, 0), l(k)(0, 1), If(dim_ = 3, l(k)(0, 2), 0)}
            d(k) = {l(k)(1, 0) - p(k)(0), l(k)(1, 1) - p(k)(1), If(dim_ = 3, l(k)(1, 2), 0) - p(k)(2)}
            If d(k).All(Function(v) v = 0) Then DispContant("第" & (k + 1).ToString & "个参数的两点重合", False) : Exit Sub
        Next
        Dim cross As Func(Of Double(), Double(), Double()) = Function(u, v) {u(1) * v(2) - u(2) * v(1), u(2) * v(0) - u(0) * v(2), u(0) * v(1) - u(1) * v(0)}
        Dim norm As Func(Of Double(), Double) = Function(u) Math.Sqrt(u(0) * u(0) + u(1) * u(1) + u(2) * u(2))
        Dim w() As Double = {p(1)(0) - p(0)(0), p(1)(1) - p(0)(1), p(1)(2) - p(0)(2)}
        Dim nv() As Double = cross(d(0), d(1))
        Dim r As Double
        If norm(nv) <= 1.0E-12 * norm(d(0)) * norm(d(1)) Then
            r = norm(cross(w, d(0))) / norm(d(0))
        Else
            r = Math.Abs(w(0) * nv(0) + w(1) * nv(1) + w(2) * nv(2)) / norm(nv)
        End If
        ShowMatrix(r, 0)
    End Sub
    ''' <summary>
    ''' For each query point (a row of sq; when empty, each point of the surface itself, leaving
    ''' itself out), the k nearest points (default 1) of the surface points sp (one point per
    ''' row), no farther than maxD (default no limit). Names(0) gets their 1-based row numbers (0
    ''' for none), Names(1) the distances.
    ''' </summary>
    Private Sub GeoNearestPointToSurf(ByVal sq As String, ByVal sp As String, ByVal sk As String, ByVal smax As String)
        Dim idx(,) As Double = Nothing, dist(,) As Double = Nothing, q(,) As Double = Nothing, p(,) As Double = Nothing
        If G2bNearest(sq, sp, sk, smax, q, p, idx, dist) = False Then Exit Sub
        ShowMatrix(idx, 0)
        ShowMatrix(dist, 1)
    End Sub
    ''' <summary>
    ''' As GeoNearestPointToSurf, but Names(0) gets the point on the surface nearest to each query
    ''' point: the mean of its k nearest surface points; Names(1) the distance to it.
    ''' </summary>
    Private Sub GeoNearestPointToSurf2(ByVal sq As String, ByVal sp As String, ByVal sk As String, ByVal smax As String)
        Dim idx(,) As Double = Nothing, dist(,) As Double = Nothing, q(,) As Double = Nothing, p(,) As Double = Nothing
        If G2bNearest(sq, sp, sk, smax, q, p, idx, dist) = False Then Exit Sub
        Dim m As Integer = q.GetLength(0), dm As Integer = p.GetLength(1), k As Integer = idx.GetLength(1)
        Dim r(m - 1, dm - 1) As Double, dd(m - 1, 0) As Double
        For i As Integer = 0 To m - 1
            Dim cnt As Integer = 0
            For j As Integer = 0 To k - 1
                If idx(i, j) = 0 Then Continue For
                cnt += 1
                For c As Integer = 0 To dm - 1 : r(i, c) += p(CInt(idx(i, j)) - 1, c) : Next
            Next
            For c As Integer = 0 To dm - 1
                r(i, c) = If(cnt = 0, Double.NaN, r(i, c) / cnt)
                dd(i, 0) += (r(i, c) - q(i, c)) ^ 2
            Next
            dd(i, 0) = Math.Sqrt(dd(i, 0))
        Next
        ShowMatrix(r, 0)
        ShowMatrix(dd, 1)
    End Sub
    Private Function G2bNearest(ByVal sq As String, ByVal sp As String, ByVal sk As String, ByVal smax As String, ByRef q(,) As Double, ByRef p(,) As Double, ByRef idx(,) As Double, ByRef dist(,) As Double) As Boolean
        Dim k As Integer = 1, maxD As Double = Double.PositiveInfinity
        If G2Mat(sp, 1, p) = False Then Return False
        Dim self As Boolean = (sq = "")
        If self Then
            q = p
        ElseIf G2Mat(sq, 2, q) = False Then
            Return False
        End If
        If q.GetLength(1) <> p.GetLength(1) Then DispContant("点的维数不一致", False) : Return False
        If sk <> "" AndAlso GetIntFromVar(sk, k, 3, 1, p.GetLength(0) - If(self, 1, 0)) = False Then Return False
        If smax <> "" AndAlso G2Dbl(smax, 4, maxD) = False Then Return False
        Dim m As Integer = q.GetLength(0), n As Integer = p.GetLength(0), dm As Integer = p.GetLength(1)
        ReDim idx(m - 1, k - 1), dist(m - 1, k - 1)
        For i As Integer = 0 To m - 1
            Dim ds(n - 1) As Double, ord(n - 1) As Integer
            For j As Integer = 0 To n - 1
                ord(j) = j
                For c As Integer = 0 To dm - 1 : ds(j) += (q(i, c) - p(j, c)) ^ 2 : Next
                ds(j) = If(self AndAlso i = j, Double.PositiveInfinity, Math.Sqrt(ds(j)))
            Next
            Array.Sort(ds.Clone, ord)
            For j As Integer = 0 To k - 1
                If ds(ord(j)) <= maxD Then
                    idx(i, j) = ord(j) + 1 : dist(i, j) = ds(ord(j))
                Else
                    idx(i, j) = 0 : dist(i, j) = Double.PositiveInfinity
                End If
            Next
        Next
        Return True
    End Function
    ''' <summary>
    ''' The data of the given columns (1-based) of a matrix, split into the runs of rows where the
    ''' first given column holds a number (a NaN cell, as FileData leaves for an empty one, breaks
    ''' a run). Names(0) gets [first row, last row] of each run, Names(1), Names(2) ... the runs.
    ''' </summary>
    Private Sub GetDataInCol(ByVal arry() As String)
        Dim a(,) As Double = Nothing
        If G2Mat(arry(0), 1, a) = False Then Exit Sub
        Dim cols As New List(Of Integer)
        For k As Integer = 1 To arry.Length - 1
            Dim c As Integer
            If GetIntFromVar(arry(k), c, k + 1, 1, a.GetLength(1)) = False Then Exit Sub
            cols.Add(c - 1)
        Next
        Dim runs As New List(Of Integer())
        Dim st As Integer = -1
        For i As Integer = 0 To a.GetLength(0)
            Dim ok As Boolean = i < a.GetLength(0) AndAlso Not Double.IsNaN(a(i, cols(0)))
            If ok AndAlso st = -1 Then st = i
            If Not ok AndAlso st <> -1 Then runs.Add({st, i - 1}) : st = -1
        Next
        If runs.Count = 0 Then DispContant("该列没有数据", False) : Exit Sub
        Dim se(runs.Count - 1, 1) As Double
        For r As Integer = 0 To runs.Count - 1 : se(r, 0) = runs(r)(0) + 1 : se(r, 1) = runs(r)(1) + 1 : Next
        ShowMatrix(se, 0)
        For r As Integer = 0 To Math.Min(runs.Count, Names.Length - 1) - 1
            Dim d(runs(r)(1) - runs(r)(0), cols.Count - 1) As Double
            For i As Integer = 0 To runs(r)(1) - runs(r)(0)
                For c As Integer = 0 To cols.Count - 1 : d(i, c) = a(runs(r)(0) + i, cols(c)) : Next
            Next
            ShowMatrix(d, r + 1)
        Next
    End Sub
    ''' <summary>
    ''' The code of a user function (a symbol, a file or a name under DefineFunction\VBNET), as
    ''' the program finds it to run it, into Names(0).
    ''' </summary>
    Private Sub GetCode(ByVal f As String)
        Dim s As String = f
        Dim code As String = SymFunction(s, Nothing, "")
        If code = "" Then code = s
        If code = "" OrElse (code = f.ToLower AndAlso GetSymIndex(f) = -1) Then DispContant("没有找到函数:" & f, False) : Exit Sub
        G2ShowStr(code, Names(0))
    End Sub
    ''' <summary>
    ''' Item i (0-based) of a list object, or all its items when i is empty, as text into
    ''' Names(0); Names(1) gets 1 on success, 0 on failure.
    ''' </summary>
    Private Sub GetObjItem(ByVal obj As String, ByVal si As String)
        Dim flag As Integer = 0
        Dim ex As Integer = GetObjIndex(obj)
        If ex <> -1 Then
            Try
                Dim v As Object = ObjVar_(ex).Value
                Dim k As Integer = SymIndex(Names(0))
                If si = "" Then
                    For i As Integer = 0 To v.Count - 1 : SymValue_(k).ArryValue.Add(CStr(v.Item(i))) : Next
                Else
                    Dim i As Integer
                    If GetIntFromVar(si, i, 2, 0, v.Count - 1) = False Then Exit Sub
                    SymValue_(k).ArryValue.Add(CStr(v.Item(i)))
                End If
                DispSymVector(k)
                flag = 1
            Catch ex1 As Exception

            End Try
        End If
        ObjSetFlag(flag, 1)
    End Sub
    ''' <summary>
    ''' The time the program started, as GetTime writes the present time.
    ''' </summary>
    Private Sub GetTime(ByVal name As String)
        Dim t As Date = Process.GetCurrentProcess.StartTime
        Dim r(,) As Double = {{t.Year, t.Month, t.Day, t.Hour, t.Minute, t.Second, t.Millisecond, t.DayOfWeek, t.DayOfYear}}
        ShowMatrix(r, name)
    End Sub
    ''' <summary>
    ''' Mode 1: the time t (a date text, or a day number as GetTimeNumber gives) moved on by the
    ''' given years, months, days, hours, minutes and seconds, as the row [y mo d h mi s]. Mode 2:
    ''' the time t as whole seconds since 1970-01-01 00:00:00.
    ''' </summary>
    Private Sub TimeFormat(ByVal st As String, ByVal sy As String, ByVal smo As String, ByVal sd As String, ByVal sh As String, ByVal smi As String, ByVal ss As String, ByVal mode As Integer)
        Dim t As Date, dv As Double
        Dim tx As String = GetStringFromVar(st)
        If GetDoubleFromVar(st, dv) Then
            t = Date.FromOADate(dv)
        ElseIf Not Date.TryParse(tx, t) Then
            DispContant("第1个参数不是有效的时间", False) : Exit Sub
        End If
        If mode = 2 Then
            ShowMatrix(Math.Floor((t - New Date(1970, 1, 1)).TotalSeconds), 0)
            Exit Sub
        End If
        Dim s() As String = {sy, smo, sd, sh, smi, ss}, v(5) As Double
        For k As Integer = 0 To 5
            If s(k) <> "" AndAlso G2Dbl(s(k), k + 2, v(k)) = False Then Exit Sub
        Next
        Try
            t = t.AddYears(CInt(v(0))).AddMonths(CInt(v(1))).AddDays(v(2)).AddHours(v(3)).AddMinutes(v(4)).AddSeconds(v(5))
        Catch ex As Exception
            DispContant("时间超出范围", False) : Exit Sub
        End Try
        Dim r(,) As Double = {{t.Year, t.Month, t.Day, t.Hour, t.Minute, t.Second + t.Millisecond / 1000}}
        ShowMatrix(r, 0)
    End Sub
#End Region

#Region "Case_k"
    ''' <summary>
    ''' Solves a Kakuro. One argument: the grid with 0 for a white cell, -1 for a black cell and
    ''' down * 100 + right for a clue cell. Two: a 0/1 mask (1 white) and the clues in that form.
    ''' Three: the mask, the right-sum clues and the down-sum clues. The filled grid (black 0) goes
    ''' to name.
    ''' </summary>
    Private Sub Kakuro(ByVal sg As String, ByVal s2 As String, ByVal s3 As String, ByVal name As String)
        Dim g(,) As Double = Nothing
        If G2Mat(sg, 1, g) = False Then Exit Sub
        Dim rows As Integer = g.GetLength(0), cols As Integer = g.GetLength(1)
        Dim white(rows - 1, cols - 1) As Boolean, right(rows - 1, cols - 1) As Integer, down(rows - 1, cols - 1) As Integer
        Dim c2(,) As Double = Nothing, c3(,) As Double = Nothing
        If s2 <> "" AndAlso G2Mat(s2, 2, c2) = False Then Exit Sub
        If s3 <> "" AndAlso G2Mat(s3, 3, c3) = False Then Exit Sub
        For Each c As Double(,) In {c2, c3}
            If c IsNot Nothing AndAlso (c.GetLength(0) <> rows OrElse c.GetLength(1) <> cols) Then DispContant("参数维度不一致", False) : Exit Sub
        Next
        For i As Integer = 0 To rows - 1
            For j As Integer = 0 To cols - 1
                If s2 = "" Then
                    white(i, j) = (g(i, j) = 0)
                    If g(i, j) > 0 Then down(i, j) = CInt(g(i, j)) \ 100 : right(i, j) = CInt(g(i, j)) Mod 100
                Else
                    white(i, j) = (g(i, j) <> 0)
                    If s3 = "" Then
                        down(i, j) = CInt(c2(i, j)) \ 100 : right(i, j) = CInt(c2(i, j)) Mod 100
                    Else
                        right(i, j) = CInt(c2(i, j)) : down(i, j) = CInt(c3(i, j))
                    End If
                End If
            Next
        Next
        ' Runs: the white cells after each clue, to the right and downwards.
        Dim runs As New List(Of List(Of Integer)), sums As New List(Of Integer)
        Dim cellRuns(rows * cols - 1) As List(Of Integer)
        For i As Integer = 0 To rows - 1
            For j As Integer = 0 To cols - 1
                If white(i, j) Then Continue For
                For Each dirv As Integer() In {New Integer() {0, 1, right(i, j)}, New Integer() {1, 0, down(i, j)}}
                    If dirv(2) = 0 Then Continue For
                    Dim run As New List(Of Integer)
                    Dim r As Integer = i + dirv(0), c As Integer = j + dirv(1)
                    Do While r < rows AndAlso c < cols AndAlso white(r, c)
                        run.Add(r * cols + c) : r += dirv(0) : c += dirv(1)
                    Loop
                    If run.Count = 0 OrElse run.Count > 9 Then DispContant("第" & (i + 1).ToString & "行第" & (j + 1).ToString & "列的提示有误", False) : Exit Sub
                    For Each cell As Integer In run
                        If cellRuns(cell) Is Nothing Then cellRuns(cell) = New List(Of Integer)
                        cellRuns(cell).Add(runs.Count)
                    Next
                    runs.Add(run) : sums.Add(dirv(2))
                Next
            Next
        Next
        Dim cells As New List(Of Integer)
        For i As Integer = 0 To rows * cols - 1
            If white(i \ cols, i Mod cols) Then
                If cellRuns(i) Is Nothing Then DispContant("第" & (i \ cols + 1).ToString & "行第" & (i Mod cols + 1).ToString & "列的白格没有提示", False) : Exit Sub
                cells.Add(i)
            End If
        Next
        Dim v(rows * cols - 1) As Integer
        ' A digit fits when it is new in each of the cell's runs and the run's sum can still be
        ' met by the cells left empty.
        Dim fits As Func(Of Integer, Integer, Boolean) =
            Function(cell As Integer, d As Integer)
                For Each ri As Integer In cellRuns(cell)
                    Dim used As Integer = 0, total As Integer = d, empty As Integer = 0
                    For Each c As Integer In runs(ri)
                        If c = cell Then Continue For
                        If v(c) = d Then Return False
                        If v(c) = 0 Then empty += 1 Else total += v(c) : used = used Or (1 << v(c))
                    Next
                    used = used Or (1 << d)
                    Dim lo As Integer = 0, hi As Integer = 0, kLo As Integer = 0, kHi As Integer = 0
                    For q As Integer = 1 To 9
                        If kLo < empty AndAlso (used And (1 << q)) = 0 Then lo += q : kLo += 1
                        If kHi < empty AndAlso (used And (1 << (10 - q))) = 0 Then hi += 10 - q : kHi += 1
                    Next
                    If kLo < empty OrElse total + lo > sums(ri) OrElse total + hi < sums(ri) Then Return False
                Next
                Return True
            End Function
        Dim solve As Func(Of Integer, Boolean) = Nothing
        solve = Function(pos As Integer)
                    If pos = cells.Count Then Return True
                    For d As Integer = 1 To 9
                        If fits(cells(pos), d) Then
                            v(cells(pos)) = d
                            If solve(pos + 1) Then Return True
                            v(cells(pos)) = 0
                        End If
                    Next
                    Return False
                End Function
        If Not solve(0) Then DispContant("该Kakuro无解", False) : Exit Sub
        Dim res(rows - 1, cols - 1) As Double
        For i As Integer = 0 To rows * cols - 1 : res(i \ cols, i Mod cols) = v(i) : Next
        ShowMatrix(res, name)
    End Sub
#End Region

End Class
