' Provides numerical integration commands and a text-export command for the form. Integralxy and
' IntergalMultiple each read a script template from the application directory, put the parsed
' arguments in place of its @-placeholders, run it with RunCode, and store the returned numbers
' into the matrices named in Names. Before parsing, each argument string is resolved through the
' symbol table (GetSymIndex/SymValue_), the matrix table (GetMathIndex/Math1) or getSymMatrix.
' Integralxy passes bulk matrix data through a temporary file and reads its result from the file
' whose path RunCode returns, while IntergalMultiple reads its results directly from the
' comma-separated string RunCode returns. PrintText writes literals, symbol values and matrices to
' a text file.
Imports System.Text

Partial Public Class FormNumber
    Inherits Form

    ''' <summary>
    ''' Integrates f(x,y) element by element using the template that TypeIs selects (1, 2 or 3); any
    ''' other TypeIs leaves sym as the bare directory, which fails the file check. The limits a and
    ''' b, and the bounds fa and fb (expressions in x), may each be a scalar or a matrix. All
    ''' non-scalar matrices must share one shape, and that shape becomes the shape of every result
    ''' matrix.
    ''' </summary>
    Private Sub Integralxy(ByVal f0 As String, ByVal a0 As String, ByVal b0 As String,
                        ByVal fa0 As String, ByVal fb0 As String,
                        ByVal err0 As String,
                     ByVal m0 As String, ByVal n0 As String, ByVal m_Max As String, ByVal n_Max As String,
                        ByRef TypeIs As Short)
        Dim i, j, k As Integer
        Dim m, n As Integer
        Dim m0_, n0_, m1_, n1_ As Integer
        Dim m_ As Integer
        Dim a, b, c, d As Matrix
        Dim er_ As Double
        Dim sym As String
        Dim a0_, b0_ As Double
        Dim fasym As String
        Dim str(0) As String
        d = Nothing
        c = Nothing
        b = Nothing
        a = Nothing
        fasym = ""
        sym = ApplicationDirectoryName
        If TypeIs = 1 Then
            sym = sym + "IntegralxyGauss.sym"
        ElseIf TypeIs = 2 Then
            sym = sym + "IntegralxyRomberg.sym"
        ElseIf TypeIs = 3 Then
            sym = sym + "IntegralxySimpson.sym"
        End If
        If My.Computer.FileSystem.FileExists(sym) = False Then
            DispContant("文件丢失:" & sym, False)
            Return
        End If
        'f-----------------
        k = GetSymIndex(f0)
        If k <> -1 Then
            f0 = SymValue_(k).ArryValue.Item(0)
        End If
        f0 = f0.ToLower
        '-------a------------------
        k = GetMathIndex(a0)
        If k <> -1 Then
            a = Math1(k)
            ' m holds the row count and n the total element count of the first non-scalar matrix
            ' seen. A 1-element matrix is reduced to a scalar and leaves n = 1, which the later
            ' parameters read as "no shape fixed yet".
            m = a.M
            n = a.K1.Length
            If n = 1 Then
                a0_ = a.K1(0, 0)
                a = Nothing
            End If
        Else
            Try
                a0_ = CDbl(a0)
                m = 1
                n = 1
            Catch ex As Exception
                DispContant("第2个参数有误", False)
                Return
            End Try
        End If
        '------b--------------------------
        k = GetMathIndex(b0)
        If k <> -1 Then
            b = Math1(k)
            If b.K1.Length = 1 Then
                b0_ = b.K1(0, 0)
                b = Nothing
            Else
                ' n = 1 means no earlier argument fixed a shape, so b's shape is adopted;
                ' otherwise b must match the stored shape exactly.
                If n = 1 Then
                    m = b.M
                    n = b.K1.Length
                Else
                    If (b.K1.Length <> n) Or (b.M <> m) Then
                        DispContant("第2、3个参数维数不对应", False)
                        Return
                    End If
                End If
            End If
        Else
            Try
                b0_ = CDbl(b0)
            Catch ex As Exception
                DispContant("第3个参数有误", False)
                Return
            End Try
        End If
        'f-----------------
        k = GetMathIndex(fa0)
        If k <> -1 Then
            c = Math1(k)
            If c.K1.Length = 1 Then
                ' A 1-element matrix becomes a constant bound text. Because c is cleared, it is
                ' later put into @Fa as if it were an expression, but without a SymFunction entry.
                fa0 = c.K1(0, 0).ToString
                c = Nothing
            Else
                If n = 1 Then
                    m = c.M
                    n = c.K1.Length
                Else
                    If (c.K1.Length <> n) Or (c.M <> m) Then
                        DispContant("第3、4个参数维数不对应", False)
                        Return
                    End If
                End If
            End If
        Else
            ' An expression bound is a function of x only. Its SymFunction output is collected in
            ' fasym, which is appended after the template, and the shortened form is what goes
            ' into the placeholder.
            k = GetSymIndex(fa0)
            If k <> -1 Then
                fa0 = SymValue_(k).ArryValue.Item(0)
            End If
            fa0 = fa0.ToLower
            str(0) = "x"
            fasym = fasym & SymFunction(fa0, str, "") & vbCrLf
            fa0 = GetShortFunctionExpress(fa0)
        End If
        'f-----------------
        k = GetMathIndex(fb0)
        If k <> -1 Then
            d = Math1(k)
            If d.K1.Length = 1 Then
                fb0 = d.K1(0, 0).ToString
                d = Nothing
            Else
                If n = 1 Then '表示前面没有2维度，直接赋值
                    m = d.M
                    n = d.K1.Length
                Else
                    If (d.K1.Length <> n) Or (d.M <> m) Then
                        DispContant("第3、5个参数维数不对应", False)
                        Return
                    End If
                End If
            End If
        Else
            k = GetSymIndex(fb0)
            If k <> -1 Then
                fb0 = SymValue_(k).ArryValue.Item(0)
            End If
            fb0 = fb0.ToLower
            str(0) = "x"
            fasym = fasym & SymFunction(fb0, str, "") & vbCrLf
            fb0 = GetShortFunctionExpress(fb0)
        End If
        ' The first count defaults to 16 when it is not an integer or is below 1; the second count
        ' follows it when empty or invalid.
        m0 = getSymMatrix(m0)
        Try
            m0_ = CInt(m0)
            If m0_ < 1 Then
                m0_ = 16
            End If
        Catch ex As Exception
            m0_ = 16
        End Try
        If n0 = "" Then
            n0_ = m0_
        Else
            n0 = getSymMatrix(n0)
            Try
                n0_ = CInt(n0)
                If n0_ < 1 Then
                    n0_ = m0_
                End If
            Catch ex As Exception
                n0_ = m0_
            End Try
        End If
        '----------2
        m_Max = getSymMatrix(m_Max)
        ' m1_ falls back to m0_ only when parsing fails; a value below 1 is kept as given.
        Try
            m1_ = CInt(m_Max)
        Catch ex As Exception
            m1_ = m0_
        End Try
        If n_Max = "" Then
            n1_ = m1_
        Else
            n_Max = getSymMatrix(n_Max)
            Try
                n1_ = CInt(n_Max)
                If n1_ < 1 Then
                    n1_ = m1_
                End If
            Catch ex As Exception
                n1_ = m1_
            End Try
        End If
        '-----------------------
        err0 = getSymMatrix(err0)
        Try
            ' The sign of the tolerance is dropped, and unparsable text gives 1e-12.
            er_ = Math.Abs(CDbl(err0))
        Catch ex As Exception
            er_ = 0.000000000001
        End Try
        Dim str0, scope As String
        scope = Run_Function.GetTempFilePath
        str0 = ""
        ' Converts counts into last indices: m_ keeps the element count so scalars can be
        ' repeated, n becomes the last column index and m the last row index. For a 2x3 matrix,
        ' m=2 and n=6 become m_=6, n=2, m=1, so the loops cover i 0..1 and j 0..2. When every
        ' argument is scalar, m=n=1 gives m_=1 and one 1x1 result.
        m_ = n
        n = n \ m - 1
        m = m - 1
        ' k counts values across all four sections and is not reset between them. Every 512 values
        ' the buffer is appended to the temp file and cleared, and the sections keep their order
        ' because every write appends.
        k = 0
        ' A scalar lower limit is repeated m_ times so its section has as many values as a matrix
        ' section.
        If a Is Nothing Then
            For i = 1 To m_ '参数1
                str0 = str0 & a0_.ToString & ","
                k = k + 1
                If k >= 512 Then '一次写入防止过高
                    My.Computer.FileSystem.WriteAllText(scope, str0, True, System.Text.Encoding.UTF8)
                    k = 0
                    str0 = ""
                End If
            Next
        Else
            For i = 0 To m
                For j = 0 To n '参数1
                    str0 = str0 & a.K1(i, j).ToString & ","
                    k = k + 1
                    If k >= 512 Then '一次写入防止过高
                        My.Computer.FileSystem.WriteAllText(scope, str0, True, System.Text.Encoding.UTF8)
                        k = 0
                        str0 = ""
                    End If
                Next
            Next
        End If
        ' Sections are separated by ';' in the order a, b, fa, fb, followed by two flags.
        str0 = str0 & ";"
        '----- 必需参数-------------
        If b Is Nothing Then
            For i = 1 To m_ '参数2
                str0 = str0 & b0_.ToString & ","
                k = k + 1
                If k >= 512 Then '一次写入防止过高
                    My.Computer.FileSystem.WriteAllText(scope, str0, True, System.Text.Encoding.UTF8)
                    k = 0
                    str0 = ""
                End If
            Next
        Else
            For i = 0 To m
                For j = 0 To n '参数2
                    str0 = str0 & b.K1(i, j).ToString & ","
                    k = k + 1
                    If k >= 512 Then '一次写入防止过高
                        My.Computer.FileSystem.WriteAllText(scope, str0, True, System.Text.Encoding.UTF8)
                        k = 0
                        str0 = ""
                    End If
                Next
            Next
        End If
        str0 = str0 & ";"
        ' An expression bound writes zeros here; its actual value comes from the @Fa text.
        If c Is Nothing Then
            For i = 1 To m_ '参数3
                str0 = str0 & "0" & ","
                k = k + 1
                If k >= 512 Then '一次写入防止过高
                    My.Computer.FileSystem.WriteAllText(scope, str0, True, System.Text.Encoding.UTF8)
                    k = 0
                    str0 = ""
                End If
            Next
        Else
            For i = 0 To m
                For j = 0 To n '参数3 
                    str0 = str0 & c.K1(i, j).ToString & ","
                    k = k + 1
                    If k >= 512 Then '一次写入防止过高
                        My.Computer.FileSystem.WriteAllText(scope, str0, True, System.Text.Encoding.UTF8)
                        k = 0
                        str0 = ""
                    End If
                Next
            Next
        End If
        str0 = str0 & ";"
        If d Is Nothing Then
            For i = 1 To m_ '参数4
                str0 = str0 & "0" & ","
                k = k + 1
                If k >= 512 Then '一次写入防止过高
                    My.Computer.FileSystem.WriteAllText(scope, str0, True, System.Text.Encoding.UTF8)
                    k = 0
                    str0 = ""
                End If
            Next
        Else
            For i = 0 To m
                For j = 0 To n '参数4
                    str0 = str0 & d.K1(i, j).ToString & ","
                    k = k + 1
                    If k >= 512 Then '一次写入防止过高
                        My.Computer.FileSystem.WriteAllText(scope, str0, True, System.Text.Encoding.UTF8)
                        k = 0
                        str0 = ""
                    End If
                Next
            Next
        End If
        str0 = str0 & ";"
        ReDim str(1)
        str(0) = "x"
        str(1) = "y"
        ' The integrand gets the variables x and y, unlike the bounds, which get x only.
        fasym = fasym & SymFunction(f0, str, "") & vbCrLf
        f0 = GetShortFunctionExpress(f0)
        ' Placeholders are matched case-insensitively. @Fxy cannot collide with @Fa or @Fb, so the
        ' order of these replacements does not matter.
        sym = My.Computer.FileSystem.ReadAllText(sym, System.Text.Encoding.UTF8)
        sym = RegReplace(sym, "(?i)@PH", scope)
        sym = RegReplace(sym, "(?i)@m0", m0_.ToString)
        sym = RegReplace(sym, "(?i)@n0", n0_.ToString)
        sym = RegReplace(sym, "(?i)@m1", m1_.ToString)
        sym = RegReplace(sym, "(?i)@n1", n1_.ToString)
        sym = RegReplace(sym, "(?i)@Er", er_.ToString)
        sym = RegReplace(sym, "(?i)@Fxy", f0)
        ' The appended flag records which form was given. With a matrix, @Fa receives the constant
        ' 0 and the values exist only in the file section.
        If c Is Nothing Then
            str0 = str0 & "0" & ";"
            sym = RegReplace(sym, "(?i)@Fa", fa0)
        Else
            str0 = str0 & "1" & ";"
            sym = RegReplace(sym, "(?i)@Fa", "0") '客户自定义函数值
        End If
        If d Is Nothing Then
            str0 = str0 & "0"
            sym = RegReplace(sym, "(?i)@Fb", fb0)
        Else
            str0 = str0 & "1"
            sym = RegReplace(sym, "(?i)@Fb", "0")
        End If
        ' This final append completes the file after the periodic flushes.
        My.Computer.FileSystem.WriteAllText(scope, str0, True, System.Text.Encoding.UTF8)
        sym = sym & vbCrLf & fasym
        ' A non-empty result is treated as the path of a result file; an empty string means the
        ' run failed.
        sym = RunCode(sym, False)
        If sym = "" Then
            DispContant("函数执行出错,请检查参数是否有误", False)
            Return
        End If
        '---------------------------------------------
        scope = My.Computer.FileSystem.ReadAllText(sym, System.Text.Encoding.UTF8)
        Dim Res() As String
        Dim m_Name() As String
        Res = scope.Split(";"c)
        m_Name = Res(0).Split(","c)
        k = MathIndex(Names(0))
        Math1(k).K1 = New Double(m, n) {}
        m_ = 0
        For i = 0 To m
            For j = 0 To n
                Math1(k).K1(i, j) = CDbl(m_Name(m_))
                m_ = m_ + 1
            Next
        Next
        显示矩阵(Math1(k).K1, m + 1, k)
        If Names.Length > 1 Then
            k = MathIndex(Names(1))
            Math1(k).K1 = New Double(m, n) {}
            m_Name = Res(1).Split(","c)
            m_ = 0
            For i = 0 To m
                For j = 0 To n
                    Math1(k).K1(i, j) = CDbl(m_Name(m_))
                    m_ = m_ + 1
                Next
            Next
            显示矩阵(Math1(k).K1, m + 1, k)
            If Names.Length > 2 Then
                k = MathIndex(Names(2))
                Math1(k).K1 = New Double(m, n) {}
                m_Name = Res(2).Split(","c)
                m_ = 0
                For i = 0 To m
                    For j = 0 To n
                        Math1(k).K1(i, j) = CDbl(m_Name(m_))
                        m_ = m_ + 1
                    Next
                Next
                显示矩阵(Math1(k).K1, m + 1, k)
                If Names.Length > 3 Then
                    k = MathIndex(Names(3))
                    Math1(k).K1 = New Double(m, n) {}
                    m_Name = Res(3).Split(","c)
                    m_ = 0
                    For i = 0 To m
                        For j = 0 To n
                            Math1(k).K1(i, j) = CDbl(m_Name(m_))
                            m_ = m_ + 1
                        Next
                    Next
                    显示矩阵(Math1(k).K1, m + 1, k)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Expects the integrand, a comma-separated list of variable names, then a pair of bound
    ''' expressions per variable. These may be followed by an optional tolerance, an optional start
    ''' count and an optional maximum count, taken in that order, so omitting one omits all that
    ''' follow.
    ''' </summary>
    Private Sub IntergalMultiple(ByRef var0() As String)
        Dim f0, er As String
        Dim fa(0), fb(0) As String
        Dim val(0) As String
        Dim m_Name, sym As String
        Dim fa0, fb0, n0Text As String
        Dim f, i, j, k As Integer
        Dim m_, n_, s_ As Integer
        Dim mi() As Integer = New Integer(0) {}
        Dim ma() As Integer = New Integer(0) {}
        sym = ApplicationDirectoryName + "IntergalMultiple.sym"
        If My.Computer.FileSystem.FileExists(sym) = False Then
            DispContant("文件丢失", False)
            Return
        End If
        '------------------
        f = var0.Length
        i = GetSymIndex(var0(0))
        If i <> -1 Then
            f0 = SymValue_(i).ArryValue.Item(0)
        Else
            f0 = var0(0)
        End If
        '-------------------------
        i = GetSymIndex(var0(1))
        If i <> -1 Then '变量1
            var0(1) = SymValue_(i).ArryValue.Item(0)
        End If
        '-------------------------求解上下限
        val = var0(1).Split(","c)
        ' Each variable needs two bounds plus the two leading arguments; for "x,y" at least 6
        ' arguments are required.
        s_ = val.Length '根据第2个参数可以知道有多少个变量x,y,z
        If s_ + s_ + 2 > f Then
            DispContant("参数个数不对应,因为根据第2个参数可确定有" + s_.ToString + "个变量，则各需要" + s_.ToString + "个上限与下限", False)
            Return
        End If
        s_ = s_ - 1
        fa = New String(s_) {}
        fb = New String(s_) {}
        mi = New Integer(s_) {}
        ma = New Integer(s_) {}
        ' The first argument of each pair is stored in fb and the second in fa. The pair is
        ' swapped again when the If-chains are built, so the first argument ends up in @Fa.
        j = 2 '因为参数1和2每一次函数都有.用于跳转到参数3
        For i = 0 To s_
            fb(i) = getSymMatrix(var0(j))
            j = j + 1
            fa(i) = getSymMatrix(var0(j))
            j = j + 1
        Next
        If j < f Then
            er = getSymMatrix(var0(j))
            j = j + 1
        Else
            er = "1e-12"
        End If
        '---------------------------------------
        If j < f Then
            ' A plain integer applies to every variable, and a negative or unparsable value gives
            ' 4 (0 is kept). A matrix must have one element per variable and is read in row-major
            ' order.
            i = GetMathIndex(var0(j))
            If i = -1 Then
                Try
                    k = CInt(var0(j))
                    If k < 0 Then
                        k = 4
                    End If
                Catch ex As Exception
                    k = 4
                End Try
                For i = 0 To s_ '初始化默认值
                    mi(i) = k
                Next
            Else
                If Math1(i).K1.Length = val.Length Then
                    k = 0
                    For m_ = 0 To Math1(i).M - 1
                        For n_ = 0 To Math1(i).K1.Length \ Math1(i).M - 1
                            mi(k) = CInt(Math1(i).K1(m_, n_))
                            k = k + 1
                        Next
                    Next
                Else
                    DispContant("第" + CStr(4 + s_ + s_) + "个参数变量元素个数和第2个参数里的变量个数不对应", False)
                    Return
                End If
            End If
            j = j + 1
        Else
            For i = 0 To s_
                mi(i) = 4
            Next
        End If
        '-------------------ma----------------
        If j < f Then
            i = GetMathIndex(var0(j))
            If i = -1 Then
                Try
                    k = CInt(var0(j))
                Catch ex As Exception
                    k = 64
                End Try
                For i = 0 To s_
                    ma(i) = k
                Next
            Else
                If Math1(i).K1.Length <> val.Length Then
                    DispContant("第" + CStr(5 + s_ + s_) + "个参数变量元素个数和第2个参数里的变量个数不对应", False)
                    Return
                End If
                k = 0
                For m_ = 0 To Math1(i).M - 1
                    For n_ = 0 To Math1(i).K1.Length \ Math1(i).M - 1
                        ma(k) = CInt(Math1(i).K1(m_, n_))
                        k = k + 1
                    Next
                Next
            End If
        Else
            For i = 0 To s_
                ma(i) = mi(i) * 4
            Next
        End If
        '------------------------------
        m_Name = ""
        ' SymFunction receives the original variable names and bound texts, before the renaming
        ' below.
        For j = 0 To s_
            m_Name = m_Name & SymFunction(fa(j), val, "") & vbCrLf '上限
            fa(j) = GetShortFunctionExpress(fa(j))
            m_Name = m_Name & SymFunction(fb(j), val, "") & vbCrLf '下限
            fb(j) = GetShortFunctionExpress(fb(j))
        Next
        m_Name = m_Name & SymFunction(f0, val, "")
        f0 = GetShortFunctionExpress(f0)
        ' Each variable name is first replaced by "@(j)" and only afterwards "@" becomes "x". With
        ' variables "y,x", writing x(0) directly for y would let the next pass, \bx\b, match the x
        ' inside x(0). The placeholder avoids this and yields x(0) and x(1).
        For j = 0 To s_
            var0(0) = "@(" & j.ToString & ")"
            var0(1) = "\b" & val(j) & "\b"
            For i = 0 To s_
                fa(i) = RegReplace(fa(i), var0(1), var0(0))
                fb(i) = RegReplace(fb(i), var0(1), var0(0))
            Next
            f0 = RegReplace(f0, var0(1), var0(0))
        Next
        For j = 0 To s_
            fa(j) = fa(j).Replace("@", "x")
            fb(j) = fb(j).Replace("@", "x")
        Next
        f0 = f0.Replace("@", "x")
        '-------------------------------
        fa0 = "If i=0" & vbCrLf & "z=" & fb(0) & vbCrLf
        fb0 = "If i=0" & vbCrLf & "z=" & fa(0) & vbCrLf
        For j = 1 To s_
            fa0 = fa0 & "ElseIf i=" & j.ToString & vbCrLf & "z=" & fb(j) & vbCrLf
            fb0 = fb0 & "ElseIf i=" & j.ToString & vbCrLf & "z=" & fa(j) & vbCrLf
        Next
        fa0 = fa0 & "End If"
        fb0 = fb0 & "End If"
        '----------------------------------
        n0Text = "" '创建要写入的n0数组
        For j = 0 To s_
            n0Text = n0Text + "n0(" & j.ToString & ")=" & mi(j).ToString & vbCrLf
            n0Text = n0Text + "n_Max(" & j.ToString & ")=" & ma(j).ToString & vbCrLf
        Next
        '----------------------------------
        sym = My.Computer.FileSystem.ReadAllText(sym, System.Text.Encoding.UTF8)
        ' @n receives the variable count minus one. @F is replaced last because its pattern also
        ' matches the start of @Fa and @Fb.
        sym = RegReplace(sym, "(?i)@n", s_.ToString)
        sym = RegReplace(sym, "(?i)@A", n0Text)
        sym = RegReplace(sym, "(?i)@Er", er)
        sym = RegReplace(sym, "(?i)@Fa", fa0)
        sym = RegReplace(sym, "(?i)@Fb", fb0)
        sym = RegReplace(sym, "(?i)@F", f0)
        sym = sym & vbCrLf & m_Name
        sym = RunCode(sym, False)
        If sym = "" Then
            DispContant("函数执行出错,请检查参数是否有误", False)
            Return
        End If
        ' The returned string is comma-separated. The first two values go to result slots 0 and 1,
        ' and the next s_+1 values become a 1 x (s_+1) row in the matrix named Names(2), if one is
        ' given.
        val = sym.Split(","c)
        ShowMatrix(CDbl(val(0)), 0)
        ShowMatrix(CDbl(val(1)), 1)
        If Names.Length > 2 Then
            i = MathIndex(Names(2))
            With Math1(i)
                .M = 1
                .K1 = New Double(0, s_) {}
                For k = 0 To s_
                    .K1(0, k) = CDbl(val(k + 2))
                Next
                显示矩阵(.K1, 1, i)
            End With
        End If
    End Sub

    ''' <summary>
    ''' var(0) is the file path or a symbol holding it. The remaining arguments are written in
    ''' order.
    ''' </summary>
    Private Sub PrintText(ByRef var() As String)
        Dim i, i1, j, k As Integer
        Dim idx, r, c As Integer
        Dim m, n As Integer
        Dim f As Boolean = True
        Dim fromDialog As Boolean = False
        Dim ch, str0 As String
        k = var.Length - 1
        ch = var(0)
        ' A mode is recognised only with three or more arguments: "1" appends, "0" overwrites and
        ' "2" picks the file through a dialog. Any other last value stays as content, and k
        ' excludes a recognised mode.
        If k > 1 Then
            str0 = getSymMatrix(var(k))
            If str0 = "1" Then
                f = True
                k = k - 1
            ElseIf str0 = "0" Then
                f = False
                k = k - 1
            ElseIf str0 = "2" Then
                Dim s As New SaveFileDialog
                s.Filter = "*.txt|*.txt"
                s.FileName = GetTimeString()
                k = k - 1
                f = True

                If s.ShowDialog = Windows.Forms.DialogResult.OK Then
                    ch = s.FileName
                    fromDialog = True
                Else
                    ' Cancelling the dialog reports 0.
                    ShowMatrix(0, 0)
                    Return
                End If
            End If
        End If

        ' A path chosen in the dialog is used as it is; otherwise a symbol name is resolved first.
        ' A missing file is created empty, and failure to create it reports 0.
        If Not fromDialog Then
            i = GetSymIndex(ch)
            If i <> -1 Then
                ch = SymValue_(i).ArryValue.item(0)
            End If
            If My.Computer.FileSystem.FileExists(ch) = 0 Then
                Try
                    My.Computer.FileSystem.WriteAllText(ch, "", False) '默认覆盖
                Catch ex As Exception
                    ShowMatrix(0, 0)
                    Return
                End Try
            End If
        End If

        str0 = ""
        j = 0
        ' i is not changed afterwards, so a completed write reports 1.
        i = 1
        For i1 = 1 To k

            ' A matrix is written as "name = [ ... ]", a symbol as name = "value", and anything
            ' else as a literal line.
            idx = GetMathIndex(var(i1)) '获取矩阵index
            If idx = -1 Then '参数直接无需要变量
                '---------------------
                idx = GetSymIndex(var(i1))
                If idx = -1 Then
                    str0 = str0 & var(i1) & vbCrLf
                Else
                    str0 += var(i1) + " = """ + SymValue_(idx).ArryValue.item(0) + """" + vbCrLf
                End If
            Else
                m = Math1(idx).M - 1
                n = Math1(idx).K1.Length \ Math1(idx).M - 1
                str0 = str0 & var(i1)
                ' A single-row matrix keeps "[ " on the same line; a multi-row one starts its
                ' values on the next line. For [[1,2],[3,4]] named A the output is "A = [", then
                ' "1,2", then "3,4  ]".
                If m = 0 Then
                    str0 = str0 & " = [ " '避免出现行1对1是矩阵而不是向量,可全部加上[  ]
                Else
                    str0 = str0 & " = [ " & vbCrLf
                End If
                For r = 0 To m
                    ' n is the last column index: the first n values are followed by a comma, and
                    ' the last value of the row is written without one.
                    For c = 0 To n - 1
                        str0 = str0 & Math1(idx).K1(r, c).ToString & ","
                        j = j + 1
                        ' After more than 512 values the buffer is written with the current f, and
                        ' f then becomes True. Only the first write can overwrite; later chunks
                        ' append.
                        If j > 512 Then
                            My.Computer.FileSystem.WriteAllText(ch, str0, f)
                            f = True
                            j = 0
                            str0 = ""
                        End If
                    Next
                    str0 = str0 & Math1(idx).K1(r, n).ToString
                    If r = m Then
                        str0 = str0 & "  ]" & vbCrLf
                    Else
                        str0 = str0 & vbCrLf
                    End If
                Next
            End If
        Next
        ' In overwrite mode with no earlier flush, this write is the one that truncates the file.
        My.Computer.FileSystem.WriteAllText(ch, str0, f)
        '-----------------------------------
        ShowMatrix(i, 0)
    End Sub
End Class
