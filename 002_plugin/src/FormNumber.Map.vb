Partial Public Class FormNumber
#Region "数值图与矩阵转换"
    ''' <summary>
    ''' A numeric expression in named variables, parsed once and evaluated many times: + - * / ^,
    ''' brackets, pi, e and the functions sin cos tan asin acos atan sinh cosh tanh exp ln log
    ''' log10 sqrt abs floor ceil sign, pow(a,b), atan2(y,x), min(a,b), max(a,b).
    ''' </summary>
    Private Class MapExpress
        Private tok_ As New List(Of String)
        Private pos_ As Integer
        Private var_ As Dictionary(Of String, Integer)
        Private x_() As Double

        Sub New(ByVal f As String, ByVal var As Dictionary(Of String, Integer))
            var_ = var
            For Each m As System.Text.RegularExpressions.Match In
                    System.Text.RegularExpressions.Regex.Matches(f.ToLower, "\d+\.?\d*(e[+-]?\d+)?|\.\d+(e[+-]?\d+)?|[a-z_]\w*|\S")
                tok_.Add(m.Value)
            Next
            Value(New Double(var.Count) {})
        End Sub
        ''' <summary>Throws on a syntax error or an unknown name.</summary>
        Public Function Value(ByVal x() As Double) As Double
            x_ = x
            pos_ = 0
            Dim v As Double = AddSub()
            If pos_ <> tok_.Count Then Throw New ArgumentException("表达式有误")
            Return v
        End Function
        Private Function Peek() As String
            Return If(pos_ < tok_.Count, tok_(pos_), "")
        End Function
        Private Function AddSub() As Double
            Dim v As Double = MulDiv()
            While Peek() = "+" OrElse Peek() = "-"
                pos_ += 1
                If tok_(pos_ - 1) = "+" Then v += MulDiv() Else v -= MulDiv()
            End While
            Return v
        End Function
        Private Function MulDiv() As Double
            Dim v As Double = Unary()
            While Peek() = "*" OrElse Peek() = "/"
                pos_ += 1
                If tok_(pos_ - 1) = "*" Then v *= Unary() Else v /= Unary()
            End While
            Return v
        End Function
        Private Function Unary() As Double
            If Peek() = "-" Then pos_ += 1 : Return -Unary()
            If Peek() = "+" Then pos_ += 1 : Return Unary()
            Dim v As Double = Atom()
            If Peek() = "^" Then pos_ += 1 : Return Math.Pow(v, Unary())
            Return v
        End Function
        Private Function Atom() As Double
            Dim t As String = Peek()
            pos_ += 1
            If t = "(" Then
                Dim v As Double = AddSub()
                Expect(")")
                Return v
            End If
            Dim d As Double
            If Double.TryParse(t, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then Return d
            If t = "" OrElse Not Char.IsLetter(t(0)) AndAlso t(0) <> "_"c Then Throw New ArgumentException("表达式有误")
            If Peek() <> "(" Then
                If var_.ContainsKey(t) Then Return x_(var_(t))
                If t = "pi" Then Return Math.PI
                If t = "e" Then Return Math.E
                Throw New ArgumentException("未知的变量:" & t)
            End If
            pos_ += 1
            Dim a As Double = AddSub(), b As Double = 0
            If Peek() = "," Then pos_ += 1 : b = AddSub()
            Expect(")")
            Select Case t
                Case "sin" : Return Math.Sin(a)
                Case "cos" : Return Math.Cos(a)
                Case "tan" : Return Math.Tan(a)
                Case "asin" : Return Math.Asin(a)
                Case "acos" : Return Math.Acos(a)
                Case "atan" : Return Math.Atan(a)
                Case "sinh" : Return Math.Sinh(a)
                Case "cosh" : Return Math.Cosh(a)
                Case "tanh" : Return Math.Tanh(a)
                Case "exp" : Return Math.Exp(a)
                Case "ln", "log" : Return Math.Log(a)
                Case "log10" : Return Math.Log10(a)
                Case "sqrt" : Return Math.Sqrt(a)
                Case "abs" : Return Math.Abs(a)
                Case "floor" : Return Math.Floor(a)
                Case "ceil" : Return Math.Ceiling(a)
                Case "sign" : Return Math.Sign(a)
                Case "pow" : Return Math.Pow(a, b)
                Case "atan2" : Return Math.Atan2(a, b)
                Case "min" : Return Math.Min(a, b)
                Case "max" : Return Math.Max(a, b)
            End Select
            Throw New ArgumentException("未知的函数:" & t)
        End Function
        Private Sub Expect(ByVal s As String)
            If Peek() <> s Then Throw New ArgumentException("表达式有误")
            pos_ += 1
        End Sub
    End Class

    ''' <summary>
    ''' Parses f (an expression or a symbol holding one) in the given variable names; shows the
    ''' reason and returns Nothing when it cannot.
    ''' </summary>
    Private Function GetMapExpress(ByVal f As String, ByVal ParamArray names() As String) As MapExpress
        Dim i As Integer = GetSymIndex(f)
        If i <> -1 Then f = SymValue_(i).ArryValue.Item(0)
        Dim var As New Dictionary(Of String, Integer)
        For i = 0 To names.Length - 1
            var(names(i)) = i
        Next
        Try
            Return New MapExpress(f, var)
        Catch ex As Exception
            DispContant("第1个参数:" & ex.Message, False)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Paints z (row 0 at the bottom) as an m×n picture: each value is placed on [vmin, vmax]
    ''' and coloured from c0 to c1 (Type_ 0) or from black to white (Type_ 1). Values that are not
    ''' numbers stay white.
    ''' </summary>
    Private Function DrawValueMap(ByRef z(,) As Double, ByVal m As Integer, ByVal n As Integer, ByVal vmin As Double, ByVal vmax As Double,
                                  ByVal Type_ As Integer, ByVal c0 As Color, ByVal c1 As Color) As Bitmap
        Dim rows As Integer = z.GetLength(0), cols As Integer = z.Length \ rows
        Dim b As New Bitmap(m, n)
        If Type_ = 1 Then c0 = Color.Black : c1 = Color.White
        For i As Integer = 0 To n - 1
            For j As Integer = 0 To m - 1
                Dim v As Double = z((n - 1 - i) * rows \ n, j * cols \ m)
                If Double.IsNaN(v) OrElse Double.IsInfinity(v) Then
                    b.SetPixel(j, i, Color.White)
                Else
                    Dim t As Double = If(vmax > vmin, (v - vmin) / (vmax - vmin), 0.5)
                    t = Math.Max(0.0, Math.Min(1.0, t))
                    b.SetPixel(j, i, Color.FromArgb(CInt(c0.R + (CInt(c1.R) - c0.R) * t), CInt(c0.G + (CInt(c1.G) - c0.G) * t), CInt(c0.B + (CInt(c1.B) - c0.B) * t)))
                End If
            Next
        Next
        Return b
    End Function

    ''' <summary>
    ''' Gets vmin and vmax (argument positions k, k+1); a blank one is the smallest or largest
    ''' finite value of z.
    ''' </summary>
    Private Function GetMapRange(ByRef z(,) As Double, ByVal vmin As String, ByVal vmax As String, ByVal k As Integer, ByRef v0 As Double, ByRef v1 As Double) As Boolean
        v0 = Double.PositiveInfinity : v1 = Double.NegativeInfinity
        For Each v As Double In z
            If Not (Double.IsNaN(v) OrElse Double.IsInfinity(v)) Then
                v0 = Math.Min(v0, v) : v1 = Math.Max(v1, v)
            End If
        Next
        If vmin <> "" AndAlso GetDoubleFromVar(vmin, v0) = False Then
            DispContant("第" & k.ToString & "个参数有误", False)
            Return False
        End If
        If vmax <> "" AndAlso GetDoubleFromVar(vmax, v1) = False Then
            DispContant("第" & (k + 1).ToString & "个参数有误", False)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' MapValue(f, x0, x1, [y0], [y1], [vmin], [vmax], [m], [n], [type]): evaluates f(x, y) on an
    ''' m×n grid over [x0, x1]×[y0, y1] (y0, y1 default to x0, x1; n to m) and paints it as a
    ''' value map (type 0 blue to red, 1 grey). The picture is the answer, the values (n×m, row i
    ''' at y0 + i·dy) the second answer.
    ''' </summary>
    Private Sub MapValue(ByVal f As String, ByVal x0 As String, ByVal x1 As String, ByVal y0 As String, ByVal y1 As String,
                         ByVal vmin As String, ByVal vmax As String, ByVal m As String, ByVal n As String, ByVal type As String)
        Dim xa, xb, ya, yb, v0, v1 As Double
        Dim mm, nn, tp As Integer
        If GetDoubleFromVar(x0, xa) = False Then DispContant("第2个参数有误", False) : Exit Sub
        If GetDoubleFromVar(x1, xb) = False Then DispContant("第3个参数有误", False) : Exit Sub
        ya = xa : yb = xb
        If y0 <> "" AndAlso GetDoubleFromVar(y0, ya) = False Then DispContant("第4个参数有误", False) : Exit Sub
        If y1 <> "" AndAlso GetDoubleFromVar(y1, yb) = False Then DispContant("第5个参数有误", False) : Exit Sub
        If GetIntFromVar(m, mm, 8, 1, 10000) = False Then Exit Sub
        nn = mm
        If n <> "" AndAlso GetIntFromVar(n, nn, 9, 1, 10000) = False Then Exit Sub
        If GetIntFromVar(type, tp, 10, 0, 1) = False Then Exit Sub
        Dim fx As MapExpress = GetMapExpress(f, "x", "y")
        If fx Is Nothing Then Exit Sub
        Dim z(nn - 1, mm - 1) As Double
        Dim p(1) As Double
        Try
            For i As Integer = 0 To nn - 1
                p(1) = If(nn = 1, ya, ya + (yb - ya) * i / (nn - 1))
                For j As Integer = 0 To mm - 1
                    p(0) = If(mm = 1, xa, xa + (xb - xa) * j / (mm - 1))
                    z(i, j) = fx.Value(p)
                Next
            Next
        Catch ex As Exception
            DispContant("第1个参数:" & ex.Message, False)
            Exit Sub
        End Try
        If GetMapRange(z, vmin, vmax, 6, v0, v1) = False Then Exit Sub
        ShowObject(DrawValueMap(z, mm, nn, v0, v1, tp, Color.Blue, Color.Red), 0)
        ShowMatrix(z, 1)
    End Sub

    ''' <summary>
    ''' MapValue2(z, m, [n], [vmin], [vmax], [type], [c0], [c1]): paints the matrix z as an m×n
    ''' value map (n defaults to keep z's aspect), coloured from the Color object c0 to c1 (default
    ''' blue to red) or grey for type 1. The picture is the answer.
    ''' </summary>
    Private Sub MapValue2(ByVal z As String, ByVal m As String, ByVal n As String, ByVal vmin As String,
                          ByVal vmax As String, ByVal type As String, ByVal c0 As String, ByVal c1 As String)
        Dim p As Matrix = Nothing
        If GetMatrixFromVar(z, 1, p) = False Then Exit Sub
        Dim k(,) As Double = p.K1
        Dim mm, nn, tp As Integer
        Dim v0, v1 As Double
        If GetIntFromVar(m, mm, 2, 1, 10000) = False Then Exit Sub
        nn = Math.Max(1, CInt(mm * k.GetLength(0) / (k.Length \ k.GetLength(0))))
        If n <> "" AndAlso GetIntFromVar(n, nn, 3, 1, 10000) = False Then Exit Sub
        If GetMapRange(k, vmin, vmax, 4, v0, v1) = False Then Exit Sub
        If type <> "" AndAlso GetIntFromVar(type, tp, 6, 0, 1) = False Then Exit Sub
        Dim col0 As Color = Color.Blue, col1 As Color = Color.Red
        If c0 <> "" AndAlso GetObjFromVar(c0, col0, "Color") = False Then DispContant("第7个参数必须为颜色变量", False) : Exit Sub
        If c1 <> "" AndAlso GetObjFromVar(c1, col1, "Color") = False Then DispContant("第8个参数必须为颜色变量", False) : Exit Sub
        ShowObject(DrawValueMap(k, mm, nn, v0, v1, tp, col0, col1), 0)
    End Sub

    ''' <summary>
    ''' MinRosenbrock(f, x0, [lim], [alpha], [beta], [eps], [n]): minimises f(x1..xk) (x when k = 1)
    ''' from x0 by Rosenbrock's rotating-directions search. A successful step along a direction is
    ''' multiplied by alpha, a failed one by beta; after each stage the directions are turned
    ''' toward the stage's total move. lim &gt; 0 keeps every xi within x0i ± lim. The search ends
    ''' when a stage moves less than eps or after n trials. x is stored under name, f(x) is the
    ''' second answer.
    ''' </summary>
    Private Sub RosenbrockLmit(ByVal f As String, ByVal x0 As String, ByVal lim As String, ByVal alpha As String, ByVal beta As String,
                               ByVal eps As String, ByVal loopN As String, ByVal name As String)
        Dim p As Matrix = Nothing
        If GetMatrixFromVar(x0, 2, p) = False Then Exit Sub
        Dim lm, al, be, ep As Double, nLoop As Integer
        If GetDoubleFromVar(lim, lm) = False Then DispContant("第3个参数有误", False) : Exit Sub
        If GetDoubleFromVar(alpha, al) = False OrElse al <= 1 Then DispContant("第4个参数必须大于1", False) : Exit Sub
        If GetDoubleFromVar(beta, be) = False OrElse be <= -1 OrElse be >= 0 Then DispContant("第5个参数必须在-1与0之间", False) : Exit Sub
        If GetDoubleFromVar(eps, ep) = False OrElse ep <= 0 Then DispContant("第6个参数必须大于0", False) : Exit Sub
        If GetIntFromVar(loopN, nLoop, 7, 1, Integer.MaxValue) = False Then Exit Sub
        Dim n As Integer = p.K1.Length
        Dim x(n - 1), xs(n - 1), s(n - 1), a(n - 1) As Double
        Dim names(n - 1) As String
        Dim i, j, k As Integer
        i = 0
        For Each v As Double In p.K1
            x(i) = v : xs(i) = v
            names(i) = "x" & (i + 1).ToString
            i += 1
        Next
        Dim fx As MapExpress = If(n = 1, GetMapExpress(f, "x1", "x"), GetMapExpress(f, names))
        If fx Is Nothing Then Exit Sub
        Dim d(n - 1, n - 1) As Double
        For i = 0 To n - 1
            d(i, i) = 1
        Next
        Dim xv(n) As Double, y(n - 1) As Double
        Dim eval = Function(t() As Double) As Double
                       Array.Copy(t, xv, n)
                       xv(n) = t(0)
                       Return fx.Value(xv)
                   End Function
        Dim fbest As Double, iter As Integer = 0
        Try
            fbest = eval(x)
            Do
                Dim ok(n - 1), bad(n - 1) As Boolean
                For i = 0 To n - 1
                    s(i) = 0.1 * Math.Max(1, Math.Abs(x(i)))
                    a(i) = 0
                Next
                Do
                    For i = 0 To n - 1
                        Dim inBox As Boolean = True
                        For j = 0 To n - 1
                            y(j) = x(j) + s(i) * d(i, j)
                            If lm > 0 AndAlso Math.Abs(y(j) - xs(j)) > lm Then inBox = False
                        Next
                        Dim fy As Double = If(inBox, eval(y), Double.NaN)
                        If inBox AndAlso fy <= fbest Then
                            Array.Copy(y, x, n)
                            fbest = fy
                            a(i) += s(i)
                            s(i) *= al
                            ok(i) = True
                        Else
                            s(i) *= be
                            bad(i) = True
                        End If
                        iter += 1
                    Next
                Loop Until iter >= nLoop OrElse Array.TrueForAll(s, Function(t) Math.Abs(t) < ep) _
                    OrElse (Array.TrueForAll(ok, Function(t) t) AndAlso Array.TrueForAll(bad, Function(t) t))
                ' The stage's move: sum of a(i)·d(i).
                Dim moved As Double = 0
                For j = 0 To n - 1
                    Dim mj As Double = 0
                    For i = 0 To n - 1
                        mj += a(i) * d(i, j)
                    Next
                    moved += mj * mj
                Next
                If Math.Sqrt(moved) < ep OrElse iter >= nLoop Then Exit Do
                ' Gram-Schmidt on q(i) = sum over k >= i of a(k)·d(k); a zero q keeps its direction.
                Dim nd(n - 1, n - 1) As Double
                For i = 0 To n - 1
                    Dim q(n - 1) As Double
                    For k = i To n - 1
                        For j = 0 To n - 1
                            q(j) += a(k) * d(k, j)
                        Next
                    Next
                    If a(i) = 0 Then
                        For j = 0 To n - 1
                            q(j) = d(i, j)
                        Next
                    End If
                    For k = 0 To i - 1
                        Dim dot As Double = 0
                        For j = 0 To n - 1
                            dot += q(j) * nd(k, j)
                        Next
                        For j = 0 To n - 1
                            q(j) -= dot * nd(k, j)
                        Next
                    Next
                    Dim len As Double = 0
                    For j = 0 To n - 1
                        len += q(j) * q(j)
                    Next
                    len = Math.Sqrt(len)
                    For j = 0 To n - 1
                        nd(i, j) = If(len > 1.0E-300, q(j) / len, d(i, j))
                    Next
                Next
                d = nd
            Loop
        Catch ex As Exception
            DispContant("第1个参数:" & ex.Message, False)
            Exit Sub
        End Try
        Dim r(n - 1, 0) As Double
        For i = 0 To n - 1
            r(i, 0) = x(i)
        Next
        ShowMatrix(r, name)
        ShowMatrix(fbest, 1)
    End Sub

    ''' <summary>
    ''' MatrixFromData2d(v): the ClassData2d object v as a matrix.
    ''' </summary>
    Private Sub MatrixFromData2d(ByVal v As String)
        Dim d As ClassData2d = Nothing
        If GetObjFromVar(v, d, "ClassData2d") = False Then
            DispContant("参数必须为ClassData2d变量", False)
            Exit Sub
        End If
        Dim k(0, 0) As Double
        d.GetData(k)
        ShowMatrix(k, 0)
    End Sub

    ''' <summary>
    ''' Type_ 255: the List(Of Double()) object v (rows of equal length) as a matrix; 1: the matrix
    ''' v as a ClassData2d object; 0: the matrix v as a List(Of Double()) object, one array per row.
    ''' </summary>
    Private Sub MatrixToFun(ByVal v As String, ByVal Type_ As Integer)
        If Type_ = 255 Then
            Dim data As List(Of Double()) = Nothing
            If GetObjFromVar(v, data, "List`1[System.Double[]]") = False OrElse data.Count = 0 Then
                DispContant("参数必须为非空的List(Of Double())变量", False)
                Exit Sub
            End If
            Dim k(data.Count - 1, data(0).Length - 1) As Double
            For i As Integer = 0 To data.Count - 1
                If data(i).Length <> data(0).Length Then
                    DispContant("各行数据长度不一致", False)
                    Exit Sub
                End If
                For j As Integer = 0 To data(i).Length - 1
                    k(i, j) = data(i)(j)
                Next
            Next
            ShowMatrix(k, 0)
            Exit Sub
        End If
        Dim p As Matrix = Nothing
        If GetMatrixFromVar(v, 1, p) = False Then Exit Sub
        Dim rows As Integer = p.K1.GetLength(0), cols As Integer = p.K1.Length \ rows
        If Type_ = 1 Then
            Dim d As New ClassData2d(rows, cols)
            d.SetData(p.K1)
            ShowObject(d, 0)
        Else
            Dim data As New List(Of Double())
            For i As Integer = 0 To rows - 1
                Dim r(cols - 1) As Double
                For j As Integer = 0 To cols - 1
                    r(j) = p.K1(i, j)
                Next
                data.Add(r)
            Next
            ShowObject(data, 0)
        End If
    End Sub

    ''' <summary>
    ''' MapIndex(obj, n): each row of 1-based column indices (a matrix or a List(Of Double())
    ''' object) becomes a 0/1 row of n columns, as a ClassData2d object.
    ''' </summary>
    Private Sub MapIndex(ByVal obj As String, ByVal colNum As String)
        Dim c As Integer
        If GetIntFromVar(colNum, c, 2, 1, Integer.MaxValue) = False Then Exit Sub
        Dim i As Integer = GetMathIndex(obj)
        If i <> -1 Then
            ShowObject(ModuleFun.MapIndex(Math1(i).K1, c), 0)
            Exit Sub
        End If
        Dim data As List(Of Double()) = Nothing
        If GetObjFromVar(obj, data, "List`1[System.Double[]]") = False Then
            DispContant("第1个参数必须为矩阵或List(Of Double())变量", False)
            Exit Sub
        End If
        ShowObject(ModuleFun.MapIndex(data, c), 0)
    End Sub
#End Region
End Class
