' Runs fractal, sparse-size, iterated-function-system and symbolic-sum commands from the form's
' string arguments. Fractal2D picks a script template by type, checks and parses its numeric
' arguments, and fills the template's placeholders with those values and a rewritten expression.
' It then runs the script through RunCode and loads the resulting file of ';'-separated rows of
' ','-separated numbers into matrices. GetSparseSize, GetSparseSize2 and FractalIFS2 check
' arguments and hand matrices to Run_Function, then show or store what comes back. SymSum builds
' the source text of a generated function SKFun, and uses RegSymSum with SymSumCall when the
' expression matches. All of them share form state: Math1, Names, SymValue_, Ans and the SymSum
' fields.
Imports System.Text.RegularExpressions
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 2次元フラクタル
    ''' </summary>
    ''' <param name="f">関数</param>
    ''' <param name="x0">実数下限</param>
    ''' <param name="x1">実数上限</param>
    ''' <param name="y0">虚数下限</param>
    ''' <param name="y1">虚数上限</param>
    ''' <param name="m">横幅</param>
    ''' <param name="n">縦幅</param>
    ''' <param name="LoopSum">反復上限</param>
    ''' <param name="Error_">誤差限</param>
    ''' <param name="var1">Julia定数を格納する行列変数名</param>
    ''' <param name="Type_">1:Newton, 2and4:Mandelbrot, 3:Steffensen method</param>
    Private Sub Fractal2D(ByVal f As String, ByVal x0 As String, ByVal x1 As String, ByVal y0 As String, ByVal y1 As String, _
                              ByVal m As String, ByVal n As String, ByVal LoopSum As String, ByVal Error_ As String, _
                              ByRef var1 As String, ByRef Type_ As Integer)
        ' cx and cy are set only for types 2 and 4, from a two-element matrix variable; the other
        ' doubles hold the parsed region bounds and tolerance.
        Dim x00, x11, y00, y11, Error1, cx, cy As Double
        Dim i, j, s, mm, nn, kk As Integer
        Dim tx As String
        tx = ApplicationDirectoryName
        ' No file name is appended for a Type_ other than 1 to 4, so the existence check below
        ' then tests the directory path alone.
        If Type_ = 1 Then
            tx += "FractalNewton.sym"
        ElseIf Type_ = 2 Then
            tx += "FractalMandelbrot.sym"
        ElseIf Type_ = 4 Then
            tx += "FractalMandelbrot2.sym"
        ElseIf Type_ = 3 Then
            tx += "FractalSteffensen.sym"
        End If
        ' The template is checked before any argument is parsed, so a missing file stops the
        ' command without touching f or any matrix.
        If My.Computer.FileSystem.FileExists(tx) = False Then
            DispContant("文件丢失:" & tx, False)
            Exit Sub
        End If

        ' If f names a symbolic variable, f becomes that variable's first stored value; if that
        ' value is the path of an existing file, the file's text becomes the expression.
        i = GetSymIndex(f)
        If i <> -1 Then
            f = SymValue_(i).ArryValue(0)
            If My.Computer.FileSystem.FileExists(f) Then
                f = My.Computer.FileSystem.ReadAllText(f, System.Text.Encoding.Default)
            End If
        End If


        ' Each numeric argument is first resolved through getSymMatrix, so a variable name can
        ' stand in for the number. A failed conversion reports the argument's position, counting f
        ' as the first, and aborts.
        x0 = getSymMatrix(x0)
        Dim fun1 As String
        Try
            x00 = CDbl(x0)
        Catch ex As Exception
            DispContant("第2个参数有误", False)
            Exit Sub
        End Try
        x1 = getSymMatrix(x1)
        Try
            x11 = CDbl(x1)
        Catch ex As Exception
            DispContant("第3个参数有误", False)
            Exit Sub
        End Try

        ' An empty imaginary bound reuses the real bound, e.g. x0=-2, x1=2 with y0 and y1 empty
        ' gives -2..2 on both axes.
        If y0 = "" Then
            y00 = x00
        Else
            y0 = getSymMatrix(y0)
            Try
                y00 = CDbl(y0)
            Catch ex As Exception
                DispContant("第4个参数有误", False)
                Exit Sub
            End Try
        End If
        If y1 = "" Then
            y11 = x11
        Else
            y1 = getSymMatrix(y1)
            Try
                y11 = CDbl(y1)
            Catch ex As Exception
                DispContant("第5个参数有误", False)
                Exit Sub
            End Try
        End If
        m = getSymMatrix(m)
        Try
            mm = CInt(m)
            ' mm must be at least 1 because it becomes the upper array bound mm-1 after the script
            ' runs.
            If mm < 1 Then
                DispContant("第6个参数必须大于0", False)
                Exit Sub
            End If
        Catch ex As Exception
            DispContant("第6个参数有误", False)
            Exit Sub
        End Try
        ' An empty height makes the grid square, with nn equal to mm.
        If n = "" Then
            nn = mm
        Else
            n = getSymMatrix(n)
            Try
                nn = CInt(n)
                If nn < 1 Then
                    DispContant("第7个参数必须大于0", False)
                    Exit Sub
                End If
            Catch ex As Exception
                DispContant("第7个参数有误", False)
                Exit Sub
            End Try
        End If
        ' No range check is made on the iteration limit or on the tolerance; only their conversion
        ' is checked.
        LoopSum = getSymMatrix(LoopSum)
        Try
            kk = CInt(LoopSum)
        Catch ex As Exception
            DispContant("第8个参数有误", False)
            Exit Sub
        End Try
        Error_ = getSymMatrix(Error_)
        Try
            Error1 = CDbl(Error_)
        Catch ex As Exception
            DispContant("第9个参数有误", False)
            Exit Sub
        End Try

        ' For the Mandelbrot types, a non-empty var1 must name a matrix with exactly two elements.
        ' Type 2 reports a failure as argument 10, type 4 as argument 9.
        If (Type_ = 2 Or Type_ = 4) AndAlso var1 <> "" Then
            i = GetMathIndex(var1)
            If i = -1 Then
                If Type_ = 2 Then
                    i = 10
                Else
                    i = 9
                End If
                DispContant("第" & i.ToString & "个参数必须为矩阵变量", False)
                Exit Sub
            End If
            If Math1(i).K1.Length <> 2 Then
                If Type_ = 2 Then
                    i = 10
                Else
                    i = 9
                End If
                DispContant("第" & i.ToString & "个参数必须为仅包含2个元素的矩阵变量", False)
                Exit Sub
            End If

            ' cy is read from K1(0,1) when m is 1 and from K1(1,0) otherwise, so the second
            ' element is found for either layout of the two elements.
            cx = Math1(i).K1(0, 0)
            If Math1(i).m = 1 Then
                cy = Math1(i).K1(0, 1)
            Else
                cy = Math1(i).K1(1, 0)
            End If

        End If
        ' Newton's type rewrites f into its iteration x-(f)/(d), where d is the derivative text
        ' Diff returns for f in x. For example, f=x^2-1 becomes x-(x^2-1)/(d).
        If Type_ = 1 Then
            fun1 = Run_Function.Diff(f, "x", False)
            f = "x-(" & f & ")/(" & fun1 & ")"
        End If
        ' A standalone i becomes one*1, and the script declares one (see below). A literal such as
        ' 2i is untouched here, because no word boundary separates 2 from i; the next regex
        ' handles it.
        f = RegReplace(f, "\bi\b", "one*1")
        ' Any digit run ending in a standalone i is rewritten through Fractal2D_Reg_Call, e.g.
        ' 2.5i becomes (2.5*one).
        Dim r_ As New Regex("[\d\.]*\di\b")
        f = r_.Replace(f, AddressOf Fractal2D_Reg_Call)

        ' The template text is read and then gains a declaration of one. Each placeholder is
        ' replaced case-insensitively, and no other placeholder's name begins with @m, @n or @F.
        tx = My.Computer.FileSystem.ReadAllText(tx, System.Text.Encoding.Default)
        tx += vbCrLf & "Dim one as new plural(0,1)"
        tx = RegReplace(tx, "(?i)@m", mm.ToString)
        tx = RegReplace(tx, "(?i)@n", nn.ToString)
        tx = RegReplace(tx, "(?i)@x0", x00.ToString)
        tx = RegReplace(tx, "(?i)@x1", x11.ToString)
        tx = RegReplace(tx, "(?i)@y0", y00.ToString)
        tx = RegReplace(tx, "(?i)@y1", y11.ToString)
        tx = RegReplace(tx, "(?i)@LS", kk.ToString)
        tx = RegReplace(tx, "(?i)@ER", Error1.ToString)
        tx = RegReplace(tx, "(?i)@F", f)

        ' Only the Mandelbrot templates get the constants; for other types, cx and cy stay unset
        ' and are not substituted.
        If Type_ = 2 Or Type_ = 4 Then
            tx = RegReplace(tx, "(?i)@cx", cx.ToString())
            tx = RegReplace(tx, "(?i)@cy", cy.ToString())
        End If
        ' A fresh temporary file path fills @PH. RunCode's returned text is then used as the path
        ' of the output file, and an empty return is treated as a failed script.
        f = Run_Function.GetTempFilePath
        tx = RegReplace(tx, "(?i)@PH", f)
        tx = RunCode(tx, False)
        If tx = "" Then
            DispContant("请检测表达式是否有误", False)
            Exit Sub
        End If


        ' The output is read as UTF-8 and split on ';'. After mm and nn become upper bounds, the
        ' first mm+1 rows fill x, each with nn+1 comma-separated values. For example, m=3, n=2
        ' reads rows 0 to 2 with two values each.
        tx = My.Computer.FileSystem.ReadAllText(tx, System.Text.Encoding.UTF8)
        mm -= 1
        nn -= 1
        Dim ListIn() As String = tx.Split(";")
        Dim arry() As String = New String(0) {}
        Dim x(,) As Double = New Double(mm, nn) {}
        For i = 0 To mm
            arry = ListIn(i).Split(",")
            For j = 0 To nn
                x(i, j) = CDbl(arry(j))
            Next
        Next

        ' The first block of rows is the main result and is shown before any extra block is
        ' stored.
        ShowMatrix(x, 0)

        ' Further result names in Names take consecutive blocks of m rows (m being the original
        ' width). The blocks start at rows m, 2m, 3m and 4m for Names(1) to Names(4), so m=3 reads
        ' rows 3-5, 6-8, 9-11 and 12-14. Each field is converted implicitly from its text.
        mm += 1
        If Names.Length > 1 Then
            s = MathIndex(Names(1))
            Math1(s).m = mm
            mm -= 1
            ReDim Math1(s).K1(mm, nn)
            kk = mm + 1
            For i = 0 To mm
                arry = ListIn(kk + i).Split(",")
                For j = 0 To nn
                    Math1(s).K1(i, j) = arry(j)
                Next
            Next
            显示矩阵(Math1(s).K1, mm + 1, s)
            If Names.Length > 2 Then
                s = MathIndex(Names(2))
                Math1(s).m = mm + 1
                ReDim Math1(s).K1(mm, nn)
                kk = kk + kk
                For i = 0 To mm
                    arry = ListIn(kk + i).Split(",")
                    For j = 0 To nn
                        Math1(s).K1(i, j) = arry(j)
                    Next
                Next
                显示矩阵(Math1(s).K1, mm + 1, s)
                If Names.Length > 3 Then
                    s = MathIndex(Names(3))
                    Math1(s).m = mm + 1
                    ReDim Math1(s).K1(mm, nn)
                    kk = kk + mm + 1
                    For i = 0 To mm
                        arry = ListIn(kk + i).Split(",")
                        For j = 0 To nn
                            Math1(s).K1(i, j) = arry(j)
                        Next
                    Next
                    显示矩阵(Math1(s).K1, mm + 1, s)
                    If Names.Length > 4 Then
                        s = MathIndex(Names(4))
                        Math1(s).m = mm + 1
                        ReDim Math1(s).K1(mm, nn)
                        kk = kk + mm + 1
                        For i = 0 To mm
                            arry = ListIn(kk + i).Split(",")
                            For j = 0 To nn
                                Math1(s).K1(i, j) = arry(j)
                            Next
                        Next
                        显示矩阵(Math1(s).K1, mm + 1, s)
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Drops the trailing i from a match and multiplies the rest by one, e.g. 0.5i becomes
    ''' (0.5*one).
    ''' </summary>
    Private Function Fractal2D_Reg_Call(ByVal temp As Match) As String

        Return "(" & Mid(temp.Value, 1, temp.Length - 1) & "*one)"
    End Function


    ''' <summary>
    ''' Checks the four arguments in order and stops at the first bad one: a matrix variable, then a
    ''' count of at least 1, then a start index of at least 0, then a count of at least 1. The
    ''' matrix and numbers then go to Run_Function.GetSparseSize, and the returned size is shown as
    ''' a single value.
    ''' </summary>
    Private Sub GetSparseSize(ByVal a_index As String, ByVal a_Node_Sum As String, _
                          ByVal a_Node_Start_Index As String, ByVal a_ND As String)


        Dim a_index1, Node_Sum, Node_Start_Index, ND As Integer
        Dim Size As Double
        a_index1 = GetMathIndex(a_index)
        If a_index1 = -1 Then
            DispContant("第1个参数必须为矩阵变量", False)
            Exit Sub
        End If
        a_Node_Sum = getSymMatrix(a_Node_Sum)
        Try
            Node_Sum = CInt(a_Node_Sum)
            If Node_Sum < 1 Then
                DispContant("第2个参数必须大于0", False)
                Exit Sub
            End If
        Catch ex As Exception
            DispContant("第2个参数有误", False)
            Exit Sub
        End Try
        a_Node_Start_Index = getSymMatrix(a_Node_Start_Index)
        Try
            Node_Start_Index = CInt(a_Node_Start_Index)

            If Node_Start_Index < 0 Then
                DispContant("第3个参数必须不小于0", False)
                Exit Sub
            End If
        Catch ex As Exception
            DispContant("第3个参数有误", False)
            Exit Sub
        End Try

        a_ND = getSymMatrix(a_ND)
        Try
            ND = CInt(a_ND)
            If ND < 1 Then
                DispContant("第4个参数必须大于0", False)
                Exit Sub
            End If
        Catch ex As Exception
            DispContant("第4个参数有误", False)
            Exit Sub
        End Try

        ' Any exception from the computation is reported as an index out of range inside the first
        ' argument, whatever its actual cause.
        Try
            Size = Run_Function.GetSparseSize(Math1(a_index1).K1, Node_Sum, Node_Start_Index, ND)
        Catch ex As Exception
            DispContant("第1个参数里的索引超出范围", False)
            Exit Sub
        End Try
        ShowMatrix(Size, 0)


    End Sub


    ''' <summary>
    ''' Uses the single-matrix overload of Run_Function.GetSparseSize, which reports success as a
    ''' Boolean; Size is shown only when that result is True.
    ''' </summary>
    Private Sub GetSparseSize2(ByVal a As String)

        Dim a_index As Integer
        Dim Size As Double

        a_index = GetMathIndex(a)
        If a_index = -1 Then
            DispContant("参数必须为矩阵变量", False)
            Exit Sub
        End If

        ' A False result is reported with the message that the matrix's elements must be integers
        ' no smaller than 1.
        If Run_Function.GetSparseSize(Math1(a_index).K1, Size) = False Then
            DispContant("矩阵变量里的元素值必须为不小于1的整数", False)
            Exit Sub
        End If

        ShowMatrix(Size, 0)


    End Sub

    ''' <summary>
    ''' Runs an iterated function system. A0 supplies the coefficient rows, p0 cumulative
    ''' probabilities, n0 the point count, xyz0 the start point and LoopSum0 the iteration count;
    ''' the resulting coordinate columns go to the names in Names.
    ''' </summary>
    Private Sub FractalIFS2(ByVal A0 As String, ByVal p0 As String, _
                            ByVal n0 As String, ByVal xyz0 As String, ByVal LoopSum0 As String)

        Dim i, j, k, p, q, Loopsum, n As Integer
        Dim P1() As Double = New Double(0) {}
        Dim xyz(,) As Double = New Double(0, 0) {}


        p = GetMathIndex(A0)
        If p = -1 Then
            DispContant("第1个变量必须为列数为6或者12的矩阵变量", False)
            Exit Sub
        Else
            ' K1.Length \ m must be 6 or 12, which the message calls the column count. The 12 case
            ' produces three coordinates and the 6 case two.
            i = Math1(p).K1.Length \ Math1(p).m
            If i <> 6 And i <> 12 Then
                DispContant("第1个变量必须为列数为6或者12的矩阵变量", False)
                Exit Sub
            End If
        End If

        i = GetMathIndex(p0)

        ' Without a probability variable, only an A0 whose m is 1 is accepted, and it gets the
        ' single value 1.2, which passes the check below.
        If i = -1 Then
            If Math1(p).m = 1 Then
                P1(0) = 1.2
            Else
                DispContant("第2个变量有误", False)
                Exit Sub
            End If
        Else
            If Math1(p).m <> Math1(i).K1.Length Then
                DispContant("第2个矩阵变量元素个数与第1个变量行数不一致", False)
                Exit Sub
            End If
            P1 = CopyArry2DTo1D(Math1(i).K1)
        End If
        ' The probabilities must be cumulative: the last value must be at least 1 and no value may
        ' be below the one before it. For example, {0.3,0.7,1} passes, {0.5,0.4,1} fails and
        ' {0.3,0.9} fails.
        i = P1.Length - 1

        If P1(i) < 1 Then
            DispContant("第2个概率变量里的数据有误", False)
            Exit Sub
        Else
            Do While i > 0
                If P1(i) < P1(i - 1) Then
                    DispContant("第2个概率变量里的数据有误", False)
                    Exit Sub
                End If
                i -= 1
            Loop
        End If

        n0 = getSymMatrix(n0)
        Try
            n = CInt(n0)
            If n < 1 Then
                DispContant("第3个变量有误", False)
                Exit Sub
            End If
        Catch ex As Exception
            DispContant("第3个变量有误", False)
            Exit Sub
        End Try
        ' n becomes the upper row bound of xyz, so n0=100 gives rows 0 to 99.
        n -= 1

        ' m*7 < Length holds only in the 12-value case (Length is 12m), so three coordinate
        ' columns are allocated; otherwise there are two.
        If Math1(p).m * 7 < Math1(p).K1.Length Then
            ReDim xyz(n, 2)
            ' A start point that is not a matrix variable must be a number and is copied to every
            ' coordinate. A matrix variable must have exactly 3 elements here (2 in the other
            ' branch), copied in storage order into row 0.
            i = GetMathIndex(xyz0)
            If i = -1 Then
                Try
                    xyz(0, 0) = CDbl(xyz0)
                Catch ex As Exception
                    DispContant("第4个变量有误", False)
                    Exit Sub
                End Try

                For i = 1 To 2
                    xyz(0, i) = xyz(0, 0)
                Next
            Else
                If Math1(i).K1.Length <> 3 Then
                    DispContant("第4个矩阵变量元素个数有误", False)
                    Exit Sub
                End If
                k = 0
                For j = 0 To Math1(i).m - 1
                    For q = 0 To Math1(i).K1.Length \ Math1(i).m - 1
                        xyz(0, k) = Math1(i).K1(j, q)
                        k += 1
                    Next
                Next
            End If
        Else
            ReDim xyz(n, 1)
            i = GetMathIndex(xyz0)
            If i = -1 Then
                Try
                    xyz(0, 0) = CDbl(xyz0)
                Catch ex As Exception
                    DispContant("第4个变量有误", False)
                    Exit Sub
                End Try
                xyz(0, 1) = xyz(0, 0)
            Else
                If Math1(i).K1.Length <> 2 Then
                    DispContant("第4个矩阵变量元素个数有误", False)
                    Exit Sub
                End If
                k = 0
                For j = 0 To Math1(i).m - 1
                    For q = 0 To Math1(i).K1.Length \ Math1(i).m - 1
                        xyz(0, k) = Math1(i).K1(j, q)
                        k += 1
                    Next
                Next
            End If
        End If
        ' An iteration count that cannot convert to Integer falls back to 1 instead of aborting.
        LoopSum0 = getSymMatrix(LoopSum0)
        Try
            Loopsum = LoopSum0
        Catch ex As Exception
            Loopsum = 1
        End Try

        ' xyz holds the start point in row 0 on entry and is read back as the generated points
        ' after the call.
        Run_Function.FractalIFS(Math1(p).K1, P1, Loopsum, xyz)


        ' Column 0 goes to Names(0) and column 1 to Names(1) if present. Column 2 is stored only
        ' when xyz has three columns, since Length > 2(n+1) holds only then; with 100 points, 200
        ' is not above 200 but 300 is.
        p = MathIndex(Names(0))
        Math1(p).m = n + 1
        ReDim Math1(p).K1(n, 0)
        For i = 0 To n
            Math1(p).K1(i, 0) = xyz(i, 0)
        Next
        显示矩阵(Math1(p).K1, Math1(p).m, p)
        If Names.Length > 1 Then
            p = MathIndex(Names(1))
            Math1(p).m = n + 1
            ReDim Math1(p).K1(n, 0)
            For i = 0 To n
                Math1(p).K1(i, 0) = xyz(i, 1)
            Next
            显示矩阵(Math1(p).K1, Math1(p).m, p)
            If Names.Length > 2 And xyz.Length > n + n + 2 Then
                p = MathIndex(Names(2))
                Math1(p).m = n + 1
                ReDim Math1(p).K1(n, 0)
                For i = 0 To n
                    Math1(p).K1(i, 0) = xyz(i, 2)
                Next
                显示矩阵(Math1(p).K1, Math1(p).m, p)
            End If
        End If

    End Sub


    ''' <summary>
    ''' 符号求和函数
    ''' </summary>
    ''' <param name="x">求和的变量</param>
    ''' <param name="a">其他的符号变量</param>
    ''' <param name="f">求和表达式</param>
    ''' <param name="IsOK">运行结果有无错误</param>
    ''' <returns>符号求和函数代码</returns>
    Private Function SymSum(ByRef x() As String, ByRef a() As String, _
                            ByRef f As String, ByRef IsOK As Boolean) As String
        ' IsOK starts True and turns False once any variable is written in sized form such as
        ' v(3); some later branches return an empty string while it is still True.
        IsOK = True
        Dim index, sk, n_x, n_a, n As Integer
        Dim funcname, substr, PubDefine, funcCode, prefix, temp As String
        Dim sk_0() As String = New String(0) {}
        index = GetSymIndex(f)
        If index <> -1 Then
            f = SymValue_(index).ArryValue(0)
        End If
        f = f.ToLower

        n_x = x.Length - 1
        n_a = a.Length - 1
        Dim n_x1(n_x) As Integer
        Dim n_a1(n_a) As Integer
        Dim x_kuohao(n_x) As Boolean
        Dim a_kuohao(n_a) As Boolean
        n = 0
        Try
            For sk = 0 To n_x
                ' A sized entry is split into its name and size, e.g. "v(3)" gives x(sk)="v" and
                ' size 3. A size below 1, or text that fails to convert, returns "-1".
                index = x(sk).IndexOf("(")
                If index > -1 Then
                    funcname = x(sk)
                    x(sk) = Mid(funcname, 1, index)
                    index = CInt(Mid(funcname, index + 2, funcname.Length - index - 2))
                    If index < 1 Then
                        Return "-1"
                    Else
                        n_x1(sk) = index
                        x_kuohao(sk) = True
                        n += index
                        IsOK = False
                    End If
                Else
                    x_kuohao(sk) = False
                    n += 1
                End If
            Next
        Catch ex As Exception
            Return "-1"
        End Try
        ' x_Fun holds one scalar parameter name per element, so {"t","v(3)"} needs four.
        Dim x_Fun(n - 1) As String
        n = 0
        substr = ""
        PubDefine = ""
        funcCode = "Private Function SKFun("
        funcname = "SKFun("

        ' Each sized variable v(k) becomes scalar parameters sk_v0 to sk_v(k-1). Its declaration
        ' goes into PubDefine, and lines such as v(0)=sk_v0 go into substr, so the body can index
        ' v while the signature takes plain ByRef doubles.
        For sk = 0 To n_x
            If x_kuohao(sk) Then
                prefix = "sk_" & x(sk)
                PubDefine = PubDefine & "Dim " & x(sk) & "(" & n_x1(sk).ToString & ") As Double" & vbCrLf

                For index = 0 To n_x1(sk) - 1
                    x_Fun(n) = prefix & index.ToString
                    substr = substr & x(sk) & "(" & index.ToString & ")=" & x_Fun(n) & vbCrLf
                    funcname = funcname & x_Fun(n) & ","
                    funcCode = funcCode & "ByRef " & x_Fun(n) & " As Double,"
                    n += 1
                Next
            Else
                x_Fun(n) = x(sk)
                funcname = funcname & x_Fun(n) & ","
                n += 1
                funcCode = funcCode & "ByRef " & x(sk) & " As Double,"

            End If
        Next
        ' When a is a single empty string, only x forms the signature, and the trailing comma is
        ' replaced by the closing parenthesis. For example, x={"t"} gives "Private Function
        ' SKFun(ByRef t As Double)As Double" and the call text "SKFun(t)".
        If n_a = 0 And a(0) = "" Then
            funcCode = Mid(funcCode, 1, funcCode.Length - 1) & ")As Double"
            funcname = Mid(funcname, 1, funcname.Length - 1) & ")"

        Else
            n = 0
            Try
                For sk = 0 To n_a
                    index = a(sk).IndexOf("(")
                    If index > -1 Then
                        temp = a(sk)
                        a(sk) = Mid(temp, 1, index)
                        index = CInt(Mid(temp, index + 2, temp.Length - index - 2))
                        If index < 1 Then
                            Return "-1"
                        Else
                            n_a1(sk) = index
                            a_kuohao(sk) = True
                            n += index
                            IsOK = False
                        End If
                    Else
                        a_kuohao(sk) = False
                        n += 1
                    End If
                Next
            Catch ex As Exception
                Return "-1"
            End Try

            ' When a is non-empty and no entry in x or a used the sized form, nothing is generated
            ' and an empty string is returned.
            If IsOK Then
                Return ""
            Else


                ReDim sk_0(n - 1)

                n = 0
                ' Every entry of a but the last is handled here; the last is handled separately so
                ' that its text closes both the call and the signature with ")".
                For sk = 0 To n_a - 1
                    If a_kuohao(sk) Then
                        prefix = "sk_" & a(sk)
                        PubDefine = PubDefine & "Dim " & a(sk) & "(" & n_a1(sk).ToString & ") As Double" & vbCrLf

                        For index = 0 To n_a1(sk) - 1
                            sk_0(n) = prefix & index.ToString
                            substr = substr & a(sk) & "(" & index.ToString & ")=" & sk_0(n) & vbCrLf
                            funcname = funcname & sk_0(n) & ","

                            funcCode = funcCode & "ByRef " & sk_0(n) & " As Double,"
                            n += 1
                        Next
                    Else
                        sk_0(n) = a(sk)
                        funcname = funcname & sk_0(n) & ","
                        n += 1
                        funcCode = funcCode & "ByRef " & a(sk) & " As Double,"

                    End If
                Next
                sk = n_a
                If a_kuohao(sk) Then
                    prefix = "sk_" & a(sk)
                    PubDefine = PubDefine & "Dim " & a(sk) & "(" & n_a1(sk).ToString & ") As Double" & vbCrLf

                    For index = 0 To n_a1(sk) - 1
                        sk_0(n) = prefix & index.ToString
                        substr = substr & a(sk) & "(" & index.ToString & ")=" & sk_0(n) & vbCrLf
                        funcname = funcname & sk_0(n) & ","
                        funcCode = funcCode & "ByRef " & sk_0(n) & " As Double,"
                        n += 1
                    Next
                    funcname = Mid(funcname, 1, funcname.Length - 1) & ")"
                    funcCode = Mid(funcCode, 1, funcCode.Length - 1) & ")As Double"

                Else
                    sk_0(n) = a(sk)
                    funcname = funcname & sk_0(n) & ")"
                    funcCode = funcCode & "ByRef " & a(sk) & " As Double)As Double"
                End If

            End If
        End If

        ' Without a RegSymSum match in f, the function body is only the element assignments
        ' followed by a return of the shortened expression.
        If Not RegSymSum.IsMatch(f) Then

            If IsOK Then
                Return ""
            Else
                ' On success, x and a are replaced by the flattened scalar parameter names, f
                ' becomes the call text, and IsOK is set back to True.
                x = x_Fun
                a = sk_0
                funcCode = GetShortFunctionExpress(funcCode) & vbCrLf & _
                   substr & "Return " & GetShortFunctionExpress(f) & vbCrLf & "End Function" & vbCrLf
                f = funcname
                IsOK = True
                Return funcCode

            End If
        Else
            ' Ans is saved because the generated body includes its current text; it is restored
            ' before either return. SymSumIndex and SymSumCode are reset so that SymSumCall starts
            ' from a clean state for this expression.
            Dim Ans_ As String = Ans
            SymSumIndex = 0
            SymSumCode = ""
            f = RegSymSum.Replace(f, AddressOf SymSumCall)


            ' A SymSumIndex of -1 after the replacement is treated as nothing to generate: the
            ' empty string is returned with IsOK True.
            If SymSumIndex = -1 Then
                IsOK = True
                Ans = Ans_
                Return ""
            Else

                ' The body is assembled in order: SymSumCode, the array declarations, the element
                ' assignments, Ans, and then the return of the rewritten expression, so every name
                ' the expression uses is set first.
                substr = SymSumCode & vbCrLf & PubDefine & vbCrLf & substr & vbCrLf & Ans & vbCrLf & _
                    "Return " & GetShortFunctionExpress(f)
                funcCode = GetShortFunctionExpress(funcCode) & vbCrLf & substr & _
                   vbCrLf & "End Function" & vbCrLf
                Ans = Ans_
                x = x_Fun
                a = sk_0
                f = GetShortFunctionExpress(funcname)
                Return funcCode
            End If
        End If

    End Function


End Class
