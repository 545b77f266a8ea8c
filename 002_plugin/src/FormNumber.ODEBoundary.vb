' Adds script commands to the FormNumber form: a two-point boundary-value ODE solver driven by
' three coefficient functions, a clipboard reader, a sleep, and a 0-1 knapsack solver. The ODE
' command resolves its arguments from the shared tables SymValue_ and Math1, classifies each
' boundary condition, and fills a .sym template from the application directory with the resulting
' numbers. It then writes the requested x values to a temporary file, runs the assembled script
' through RunCode, and reads the result file back. Every command returns its results through
' ShowMatrix, ShowSym or 显示矩阵, into the matrices named by Names.
Imports System.IO
Imports System.Text.RegularExpressions

Partial Public Class FormNumber
    Inherits Form

    ''' <summary>
    ''' Fp, Fq and Fr may each be a symbol-variable name, a numeric-variable name (its first element
    ''' is taken) or a literal expression. Boundary holds one or two comma-separated conditions, and
    ''' x holds the points to evaluate. Nspit, Error_ and LoopN are optional numbers with fallbacks
    ''' of 256, 1e-12 and 8.
    ''' </summary>
    Private Sub ODEBoundary(Fp As String, Fq As String, Fr As String, Boundary As String, x As String, Nspit As String, Error_ As String, LoopN As String)
        Dim i, i1, i2, i3 As Integer
        Dim a, b, c As Double
        Dim xa, xb, ya, yb As Double
        Dim t1, t2 As Double
        Dim R As Matrix

        Dim fileName As String
        Dim ss As String
        Dim flag, flag2 As Integer
        Dim RG As Regex


        '验证第1参数的合法性
        i = GetSymIndex(Fp) '是否为符号变量
        If i <> -1 Then
            Fp = SymValue_(i).ArryValue.Item(0)
        Else
            i = GetMathIndex(Fp) '是否为数值变量
            If i <> -1 Then
                Fp = Math1(i).K1(0, 0).ToString
            End If
        End If
        '验证第2参数的合法性
        i = GetSymIndex(Fq) '是否为符号变量
        If i <> -1 Then
            Fq = SymValue_(i).ArryValue.Item(0)
        Else
            i = GetMathIndex(Fq) '是否为数值变量
            If i <> -1 Then
                Fq = Math1(i).K1(0, 0).ToString
            End If
        End If
        '验证第3参数的合法性
        i = GetSymIndex(Fr) '是否为符号变量
        If i <> -1 Then
            Fr = SymValue_(i).ArryValue.Item(0)
        Else
            i = GetMathIndex(Fr) '是否为数值变量
            If i <> -1 Then
                Fr = Math1(i).K1(0, 0).ToString
            End If
        End If
        ' Lowercased, as Boundary is below, so that the regexes and the variable name "x" given to
        ' SymFunction see a single case.
        Fp = Fp.ToLower
        Fq = Fq.ToLower
        Fr = Fr.ToLower


        '解析边界条件
        If Boundary = "" Then
            DispContant("第4个边值参数有误,少边界条件", False)
            Exit Sub
        End If
        i = GetSymIndex(Boundary)
        If i <> -1 Then
            Boundary = SymValue_(i).ArryValue.Item(0)
        End If
        Boundary = Boundary.ToLower
        ' A third condition is refused here; a missing second one is reported only after the first
        ' has been parsed.
        Dim ss1 As String() = Boundary.Split(",")
        If ss1.Length > 2 Then
            DispContant("第4个参数有误", False)
            Exit Sub
        End If
        Dim s1 As String
        Dim s2 As String
        ' Derivative form: y'(x0), optionally combined with a y(x0) term and a constant, for
        ' example "y'(0)+2*y(0)=3".
        RG = New Regex("y'\([-]*\d+[\.\d]*\)")
        Boundary = ss1(0)
        If RG.IsMatch(Boundary) Then
            s1 = RG.Match(Boundary).Value
            s2 = RG.Replace(Boundary, "").Replace("=", "")
            ' Mid is 1-based. For "y'(0)" (length 5) it takes 1 character from position 4, giving
            ' "0"; for "y'(-1.5)" it gives "-1.5".
            s1 = Mid(s1, 4, s1.Length - 4)
            Try
                ' Assignment converts the string to Double; non-numeric text throws and is
                ' reported.
                xa = s1
            Catch ex As Exception
                DispContant("第4个参数有误", False)
                Exit Sub
            End Try
            ' flag = 2 marks a derivative condition at the first point; 1 marks a plain value
            ' condition.
            flag = 2
            RG = New Regex("y\([-]*\d+[\.\d]*\)")
            ' The point inside y(...) is dropped and only its coefficient matters. Trace:
            ' "+2*y(0)3" (after removing y'(0) and "=") becomes "+2*y3".
            s2 = RG.Replace(s2, "y")
            RG = New Regex("-*y\*\d+[\.\d]*|-*\d+[\.\d]*\*y|-*y")
            ' The leftmost match is the y term. For "+2*y3" the second alternative matches "2*y",
            ' which leaves "+3" in s2.
            s1 = RG.Match(s2).Value
            s2 = RG.Replace(s2, "")
            ' Strips the one '+' left behind by the removed terms, so "+3" becomes "3". A lone "+"
            ' means no constant was given.
            If s2.StartsWith("+") Then
                If s2.Length = 1 Then
                    DispContant("第4个参数有误", False)
                    Exit Sub
                Else
                    s2 = Mid(s2, 2, s2.Length - 1)
                End If
            ElseIf s2.EndsWith("+") Then
                If s2.Length = 1 Then
                    DispContant("第4个参数有误", False)
                    Exit Sub
                Else
                    s2 = Mid(s2, 1, s2.Length - 1)
                End If
            End If

            ' t1 is the coefficient of y at xa: no y term gives 0, "y" gives 1, "-y" gives -1, and
            ' otherwise the number beside "*" is used, so "2*y" gives 2.
            If s1 = "" Then
                t1 = 0
            ElseIf s1 = "-y" Then
                t1 = -1
            ElseIf s1 = "y" Then
                t1 = 1
            Else
                s1 = s1.Replace("y", "").Replace("*", "")
                Try
                    t1 = s1
                Catch ex As Exception
                    DispContant("第4个参数有误", False)
                    Exit Sub
                End Try
            End If
            ' ya is the constant side. With "y'(0)=3" no y term is found, so t1 = 0 and ya = 3.
            If s2 = "" Then
                ya = 0
            Else
                Try
                    ya = s2
                Catch ex As Exception
                    DispContant("第4个参数有误", False)
                    Exit Sub
                End Try
            End If


        Else
            ' Value form y(x0)=c. For "y(1)=2", Mid from position 3 yields "1" as xa and the
            ' remainder "2" as ya; any extra term left in s2 fails the conversion.
            RG = New Regex("y\([-]*\d+[\.\d]*\)")
            If RG.IsMatch(Boundary) Then
                s1 = RG.Match(Boundary).Value
                s2 = RG.Replace(Boundary, "").Replace("=", "")
                flag = 1
                s1 = Mid(s1, 3, s1.Length - 3)
                Try
                    ya = s2
                    xa = s1
                Catch ex As Exception
                    DispContant("第4个参数有误", False)
                    Exit Sub
                End Try
            Else
                DispContant("第4个参数有误", False)
                Exit Sub
            End If
        End If

        ' Exactly two conditions are needed.
        If ss1.Length = 1 Then
            DispContant("第4个边值参数有误,少边界条件", False)
            Exit Sub
        End If

        ' The second condition is parsed the same way, into xb, t2, yb and flag2.
        Boundary = ss1(1)
        RG = New Regex("y'\([-]*\d+[\.\d]*\)")
        If RG.IsMatch(Boundary) Then
            s1 = RG.Match(Boundary).Value
            s2 = RG.Replace(Boundary, "")
            s2 = s2.Replace("=", "")
            s1 = Mid(s1, 4, s1.Length - 4)
            Try
                xb = s1
            Catch ex As Exception
                DispContant("第4个参数有误", False)
                Exit Sub
            End Try
            flag2 = 2
            RG = New Regex("y\([-]*\d+[\.\d]*\)")
            s2 = RG.Replace(s2, "y")
            RG = New Regex("-*y\*\d+[\.\d]*|-*\d+[\.\d]*\*y|-*y")
            s1 = RG.Match(s2).Value
            s2 = RG.Replace(s2, "")
            If s2.StartsWith("+") Then
                If s2.Length = 1 Then
                    DispContant("第4个参数有误", False)
                    Exit Sub
                Else
                    s2 = Mid(s2, 2, s2.Length - 1)
                End If
            ElseIf s2.EndsWith("+") Then
                If s2.Length = 1 Then
                    DispContant("第4个参数有误", False)
                    Exit Sub
                Else
                    s2 = Mid(s2, 1, s2.Length - 1)
                End If
            End If

            If s1 = "" Then
                t2 = 0
            ElseIf s1 = "-y" Then
                t2 = -1
            ElseIf s1 = "y" Then
                t2 = 1
            Else
                s1 = s1.Replace("y", "").Replace("*", "")
                Try
                    t2 = s1
                Catch ex As Exception
                    DispContant("第4个参数有误", False)
                    Exit Sub
                End Try
            End If
            If s2 = "" Then
                yb = 0
            Else
                Try
                    yb = s2
                Catch ex As Exception
                    DispContant("第4个参数有误", False)
                    Exit Sub
                End Try
            End If

        Else
            RG = New Regex("y\([-]*\d+[\.\d]*\)")
            If RG.IsMatch(Boundary) Then
                s1 = RG.Match(Boundary).Value
                s2 = RG.Replace(Boundary, "").Replace("=", "")
                flag2 = 1
                s1 = Mid(s1, 3, s1.Length - 3)
                Try
                    yb = s2
                    xb = s1
                Catch ex As Exception
                    DispContant("第4个参数有误", False)
                    Exit Sub
                End Try
            Else
                DispContant("第4个参数有误", False)
                Exit Sub
            End If
        End If
        '验证第5个参数的合法性
        i = GetMathIndex(x)

        ' x is either a numeric variable, used whole, or a literal number placed into a new 1x1
        ' matrix.
        If i = -1 Then
            R = New Matrix
            R.m = 1
            Try
                R.K1(0, 0) = x
            Catch ex As Exception
                DispContant("第5个参数有误", False)
                Exit Sub
            End Try
        Else
            R = Math1(i)
        End If

        ' a and b become the smallest and largest requested points. The column count is the
        ' element total divided by the row count m.
        a = R.K1(0, 0)
        b = a
        For i1 = 0 To R.m - 1
            For i2 = 0 To R.K1.Length \ R.m - 1
                If R.K1(i1, i2) < a Then
                    a = R.K1(i1, i2)
                ElseIf R.K1(i1, i2) > b Then
                    b = R.K1(i1, i2)
                End If
            Next
        Next
        ' Orders the conditions so that xa <= xb, swapping every per-point value with them so each
        ' kind, coefficient and constant stays with its point.
        If xa > xb Then
            i = flag
            flag = flag2
            flag2 = i
            c = xa
            xa = xb
            xb = c
            c = t1
            t1 = t2
            t2 = c
            c = ya
            ya = yb
            yb = c
        End If

        ' Only requested x values that all lie on one side beyond [xa, xb] are refused; the
        ' templates shoot to an x outside it as well.
        If a > xb Or b < xa Then
            DispContant("第5个参数值超出边界值范围", False)
            Exit Sub
        End If

        ' After getSymMatrix: Nspit below 1 becomes 1 and unparsable text gives 256; Error_ takes
        ' its absolute value, or 1e-12; LoopN takes its absolute value, or 8.
        Nspit = getSymMatrix(Nspit)
        Error_ = getSymMatrix(Error_)
        LoopN = getSymMatrix(LoopN)
        Try
            i1 = CInt(Nspit)
            If i1 < 1 Then i1 = 1
        Catch ex As Exception
            i1 = 256
        End Try
        Try
            c = Math.Abs(CDbl(Error_))
        Catch ex As Exception
            c = 1 / 10 ^ 12
        End Try
        Try
            i2 = Math.Abs(CInt(LoopN))
        Catch ex As Exception
            i2 = 8
        End Try

        fileName = ApplicationDirectoryName

        ' Combines the two kinds into a template choice. Value/value gives 1, value/derivative
        ' gives 2, derivative/derivative gives 3, and derivative/value leaves flag at 2, so both
        ' mixed cases use ODEBoundary13.sym.
        If flag = 1 Then
            If flag2 = 1 Then
                flag = 1
            Else
                flag = 2
            End If
        ElseIf flag2 = 2 Then
            flag = 3
        End If


        If flag = 1 Then
            fileName = fileName & "ODEBoundary1.sym"
        ElseIf flag = 2 Then
            fileName = fileName & "ODEBoundary13.sym"
        Else
            fileName = fileName & "ODEBoundary3.sym"
        End If

        If My.Computer.FileSystem.FileExists(fileName) = False Then
            DispContant("文件丢失:" & fileName, False)
            Exit Sub
        End If


        ss = My.Computer.FileSystem.ReadAllText(fileName, System.Text.Encoding.Default)

        ' Placeholders are replaced case-insensitively with the loop count, tolerance, subdivision
        ' count and boundary data.
        ss = RegReplace(ss, "(?i)@LN", i2.ToString)
        ss = RegReplace(ss, "(?i)@ER", c.ToString)
        ss = RegReplace(ss, "(?i)@NS", i1.ToString)
        ss = RegReplace(ss, "(?i)@xa", xa.ToString)
        ss = RegReplace(ss, "(?i)@xb", xb.ToString)
        ss = RegReplace(ss, "(?i)@ya", ya.ToString)
        ss = RegReplace(ss, "(?i)@yb", yb.ToString)
        ' With only one derivative condition, one coefficient is passed. @Is is True when that
        ' condition sits at xb (flag2 = 2), so t2 is used; otherwise it sits at xa and t1 is used.
        If flag = 1 Or flag = 3 Then
            ss = RegReplace(ss, "(?i)@yx_a", t1.ToString)
            ss = RegReplace(ss, "(?i)@yx_b", t2.ToString)
        Else
            If flag2 = 2 Then
                ss = RegReplace(ss, "(?i)@Is", "True")
                ss = RegReplace(ss, "(?i)@yx_a", t2.ToString)
            Else
                ss = RegReplace(ss, "(?i)@Is", "False")
                ss = RegReplace(ss, "(?i)@yx_a", t1.ToString)
            End If
        End If

        ' Each coefficient function's generated code is appended to the script, and its short name
        ' then replaces @FP, @FR or @FQ.
        s2 = SymFunction(Fp, Nothing, "x")
        Fp = ModuleFun.GetShortFunctionExpress(Fp)
        ss = ss & vbCrLf & s2

        s2 = SymFunction(Fr, Nothing, "x")
        Fr = ModuleFun.GetShortFunctionExpress(Fr)
        ss = ss & vbCrLf & s2

        s2 = SymFunction(Fq, Nothing, "x")
        Fq = ModuleFun.GetShortFunctionExpress(Fq)
        ss = ss & vbCrLf & s2

        ss = RegReplace(ss, "(?i)@FP", Fp)
        ss = RegReplace(ss, "(?i)@FQ", Fq)
        ss = RegReplace(ss, "(?i)@FR", Fr)
        ' From here on, Fp, Fr and Fq are reused as the temporary path, a text buffer and the
        ' result path.
        Fp = Run_Function.GetTempFilePath()
        Fr = ""
        ' i2 now holds R's last column index; the LoopN value has already been written into the
        ' script.
        i2 = R.K1.Length \ R.m - 1
        flag = 0
        For i1 = 0 To R.m - 1
            For i3 = 0 To i2
                Fr = Fr & R.K1(i1, i3).ToString & ","
                flag += 1
                ' Flushes to the temporary file after every 513 values so the buffer stays short,
                ' and the last partial chunk is written after the loops. Every value is followed
                ' by a comma, including the final one.
                If flag > 512 Then
                    flag = 0
                    File.AppendAllText(Fp, Fr, System.Text.Encoding.UTF8)
                    Fr = ""
                End If
            Next i3
        Next i1
        File.AppendAllText(Fp, Fr, System.Text.Encoding.UTF8)
        ss = RegReplace(ss, "(?i)@PH", Fp)

        ' RunCode returns the path of a result file, or an empty string on failure.
        Fq = RunCode(ss, False)
        If Fq = "" Then
            DispContant("运算出错,请检查表达式是否有误", False)
            Exit Sub
        End If

        Fr = My.Computer.FileSystem.ReadAllText(Fq, System.Text.Encoding.UTF8)
        My.Computer.FileSystem.DeleteFile(Fq)
        ' The result fields are separated by ';': s(0) is a scalar, and s(1) and s(2) are
        ' comma-separated value lists read back in the same order the x values were written.
        Dim s() As String = Fr.Split(";")
        Dim ss2() As String = s(1).Split(",")
        ' The first output takes R's shape, and each text value is converted by assignment.
        i = MathIndex(Names(0))
        With Math1(i)
            .m = R.m
            ReDim .K1(.m - 1, i2)
            flag = 0
            For i1 = 0 To .m - 1
                For i3 = 0 To i2
                    .K1(i1, i3) = ss2(flag)
                    flag += 1
                Next i3
            Next i1
        End With
        显示矩阵(Math1(i).K1, Math1(i).m, i)

        ' A second output name receives s(2), after which the scalar s(0) is returned as value 2.
        If Names.Length > 1 Then
            i = MathIndex(Names(1))
            With Math1(i)
                .m = R.m
                ReDim .K1(.m - 1, i2)
                ss2 = s(2).Split(",")
                flag = 0
                For i1 = 0 To .m - 1
                    For i3 = 0 To i2
                        .K1(i1, i3) = ss2(flag)
                        flag += 1
                    Next i3
                Next i1
            End With
            显示矩阵(Math1(i).K1, Math1(i).m, i)

            ShowMatrix(CDbl(s(0)), 2)
        End If


    End Sub



#Region "外部过程"


    '从剪切板获取数据
    '参数1:数据类型,0.文本,1.图像,2.文件列表
    Private Sub GetDataFromClipboard(Type_ As String)
        Dim Type1 As Integer
        Dim i1 As Integer
        ' An empty argument means text. Type1 ends as 1 when data of the requested kind was found
        ' and shown, or 0 when the clipboard lacked it; that number is returned at the end.
        If Type_ = "" Then
            Type1 = 0
        Else
            Try
                Type1 = CInt(Type_)
            Catch ex As Exception
                DispContant("参数有误", False)
                Exit Sub
            End Try
        End If

        If Type1 = 0 Then
            '返回值表达式
            If Clipboard.ContainsText() Then
                ShowSym(Clipboard.GetText, 0)
                Type1 = 1
            End If
        ElseIf Type1 = 1 Then
            ' Each pixel becomes its ARGB integer, with rows from the image height and columns
            ' from its width; GetPixel takes (column, row).
            If Clipboard.ContainsImage() Then
                Dim bmp As Bitmap
                bmp = CType(Clipboard.GetImage(), Bitmap)
                i1 = MathIndex(Names(0))
                Dim a, b As Integer
                Dim Value As Integer
                Dim m, n As Integer
                m = bmp.Height - 1
                n = bmp.Width - 1
                ReDim Math1(i1).K1(m, n)
                Math1(i1).m = bmp.Height
                For a = 0 To m
                    For b = 0 To n
                        Value = bmp.GetPixel(b, a).ToArgb()
                        Math1(i1).K1(a, b) = Value
                    Next b
                Next a
                ' The bitmap is released once its pixels are copied.
                bmp.Dispose()
                显示矩阵(Math1(i1).K1, m + 1, i1)
            Else
                Type1 = 0
            End If
        ElseIf Type1 = 2 Then
            If Clipboard.ContainsFileDropList() Then
                Dim Text As String
                Dim a As System.Collections.Specialized.StringCollection
                a = Clipboard.GetFileDropList
                ' Only the first path in the drop list is returned.
                Text = a.Item(0)
                ShowSym(Text, 0)
                a.Item(0) = Text
                Type1 = 1
            Else
                Type1 = 0
            End If
        Else
            DispContant("参数有误", False)
            Exit Sub
        End If

        ShowMatrix(Type1, 1)

    End Sub


    '休眠指定时间
    '参数1:时间长(单位:毫秒)
    Private Sub ApplicationSleep(TimeS As String)

        ' Unparsable or non-positive times return without waiting; otherwise the calling thread
        ' blocks for that many milliseconds.
        TimeS = getSymMatrix(TimeS)
        Dim sleepTime As Integer
        Try
            sleepTime = CInt(TimeS)
        Catch
            Exit Sub
        End Try
        If sleepTime > 0 Then
            System.Threading.Thread.Sleep(sleepTime)
        End If

    End Sub

    '0-1背包问题
    '参数1:表示价格的数值变量,表达式
    '参数2:表示体积的数值变量,表达式
    '参数3:预设的最大体积
    '注意事项: 第1,2个参数的元素个数必须一致
    '返回值:最大总价格,0-1选择向量及计数
    Private Sub LineProg01Backpack(ByRef price As String, ByRef volume As String, ByRef sumVolume As String)

        '取x表达式值
        Dim x_Value As Double
        Dim x As Matrix = Nothing
        If GetMatrixFromVar(price, 1, x) = False Then Exit Sub

        Dim A As Matrix = Nothing
        If GetMatrixFromVar(volume, 2, A) = False Then Exit Sub


        ' Prices and volumes need the same element count but not the same shape, because both are
        ' flattened below.
        If A.K1.Length <> x.K1.Length Then
            DispContant("第1,2个参数维度不一致", False)
            Exit Sub
        End If
        If GetDoubleFromVar(sumVolume, x_Value) = False Then Exit Sub

        Dim m As Integer
        Dim C1() As Double
        Dim C2() As Double
        Dim A22(,), B2() As Double
        Dim X22() As Double

        C1 = ModuleFun.CopyArry2DTo1D(x.K1)
        C2 = ModuleFun.CopyArry2DTo1D(A.K1)

        ReDim A22(0, 0), B2(0), X22(0)

        m = C1.Length - 1
        ' Builds a single constraint row holding every item's volume, with B2(0) = capacity as its
        ' bound, passed with type code 2. For example, volumes 3, 4, 5 and capacity 8 give row [3,
        ' 4, 5] with bound 8.
        ReDim A22(0, m), X22(m + 1)

        B2(0) = x_Value
        For A1 = 0 To m
            A22(0, A1) = C2(A1)
        Next A1

        Dim bis(0) As Boolean
        bis(0) = False

        ' A22.Length equals the item count here, since A22 has one row.
        Dim clp As New ClassLineProgInt01(A22.Length)

        If clp.AddConstraint(A22, B2, 2) = False Then
            DispContant("求解失败", False)
            Exit Sub
        End If

        Dim C3(0) As Double

        ReDim C3(m)
        ' Prices are negated so that minimising the objective maximises total price. C3 holds each
        ' negated price per unit volume, with near-zero volumes replaced by the negated price
        ' times 1e6; for example, price 6 and volume 3 give C1 = -6 and C3 = -2.
        For A1 = 0 To C1.Length - 1
            C1(A1) = -C1(A1)
            If Math.Abs(C2(A1)) > 1.0E-16 Then
                C3(A1) = C1(A1) / C2(A1)
            Else
                C3(A1) = C1(A1) * 1000000.0#
            End If

        Next
        If clp.AddMinFun(C1, C3) = False Then
            DispContant("求解失败", False)
            Exit Sub
        End If

        If clp.Solve() = False Then
            DispContant("求解失败", False)
            Exit Sub
        End If

        ' The minimum is negated back to the maximum total price, and the 0-1 selection vector and
        ' its count are returned as values 1 and 2.
        ShowMatrix(-clp.GetMinValue(), 0)

        ShowMatrix(clp.GetValue(), 1)
        ShowMatrix(clp.GetCount(), 2)

    End Sub


#End Region

End Class
