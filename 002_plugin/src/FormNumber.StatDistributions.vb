' Statistics, distribution and numeric helpers for the form. Most routines resolve a variable name
' or a numeric literal into a matrix (through GetMatrixFromVar, or GetMathIndex plus Math1) and
' hand its data to a library or native routine. Results go to ShowMatrix, by slot number or by a
' name. A failure is reported through DispContant and ends the routine, so nothing is shown.
' StatisticsFun relies on state inside vStatistics_: SetParam has to run before CalcFun or
' InvCDFFun. NumberRoot and BgRand work on strings only, and CoorTransf rotates up to three
' coordinate matrices in place.
Option Explicit On
Option Strict Off

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    Private Sub OneParamFun(ByVal var As String, ByVal tp As APIFunType_E)
        '一个参数的计算函数
        Dim p As Matrix = Nothing
        If GetMatrixFromVar(var, 1, p) = False Then Exit Sub

        ' The result has the same shape as the input. For a 3x4 matrix: x = 3, y = 12 \ 3 - 1 = 3,
        ' then x = 2, so New Double(2, 3) gives 3 rows and 4 columns.
        Dim x As Integer = p.K1.GetLength(0)     '返回矩阵行数
        Dim y As Integer = p.K1.Length \ x - 1   '计算得到的矩阵列数
        x = x - 1
        Dim i As Double(,) = New Double(0, 0) {}
        i = New Double(x, y) {}                  '初始化计算结果

        ' The first element of the input, its total element count and the first element of the
        ' result are passed, so the routine works over the whole block and the output holds as
        ' many elements as the count.
        apiFun_calcFun(p.K1(0, 0), p.K1.Length, i(0, 0), tp)
        ShowMatrix(i, 0)

    End Sub

    '使用JB法检查数据是否满足正态分布
    Private Sub NormTestByJB(ByVal a As String)
        Dim p As Matrix = Nothing
        If GetMatrixFromVar(a, 0, p) Then
            ' The Jarque-Bera result goes straight to display slot 0, and nothing is shown if the
            ' variable cannot be resolved.
            ShowMatrix(data_normTestByJarqueBera(p.K1(0, 0), p.K1.Length), 0)
        End If
    End Sub

    ''' <summary>
    ''' Returning False means the name is not a known statistic, so the caller can try other
    ''' handlers. True means the call was handled, even when an error was reported and nothing was
    ''' computed.
    ''' </summary>
    Private Function StatisticsFun(ByRef funName As String, ByRef param() As String) As Boolean
        '所有的统计函数都是统一的格式:stat_.median(x)   x就是第一个参数
        Dim x As String = Mid(funName, 5, funName.Length - 4)
        Dim isInverse As Boolean = False
        If x.StartsWith("inv") Then
            isInverse = True
            x = Mid(x, 4, x.Length - 3)
        End If

        Dim y As StatFun_E = vStatistics_.GetFunType(x)
        If y = StatFun_E.Nothing_E Then
            Return False
        End If

        '计算该函数总共有多少个参数(除了第一个以外,其余都是可选参数)
        Dim Info As String = ""
        ' GetParamInfo returns the number of parameters after the first one, so the call must
        ' supply exactly num + 1 arguments.
        Dim num As Integer = vStatistics_.GetParamInfo(y, Info)
        If (num + 1) <> param.Length Then
            DispContant("函数参数个数有误", False)
            ' Returns True after reporting a bad argument count, so the caller does not treat the
            ' name as unknown.
            Return True
        End If

        '获取第一个参数,可能是一个矩阵变量,也可能是一个数字
        Dim p As Matrix = Nothing
        Dim fval As Double
        ' A numeric literal is wrapped as a one-row matrix holding that value in K1(0, 0), so both
        ' input forms reach the same calculation.
        If Double.TryParse(param(0), fval) = False Then
            If GetMatrixFromVar(param(0), 1, p) = False Then Return True
        Else
            p = New Matrix
            p.m = 1
            p.K1(0, 0) = fval
        End If

        ' After the decrement New Double(num) holds exactly num values. With no extra parameters,
        ' num becomes -1, the array is empty and the loop below does not run.
        num = num - 1
        Dim dd As Double() = New Double(num) {}
        '获取第1-N个参数(可选参数)
        For i As Integer = 0 To num
            ' Each extra argument is parsed into dd(i) with 0.0 as the default. The last argument,
            ' i + 2, is that argument's one-based position in the call.
            If GetDoubleFromStr(param(i + 1), dd(i), 0.0#, i + 2) = False Then Return True
        Next i

        Dim j As Double(,) = New Double(0, 0) {}
        ' The output has p.m rows and Length \ p.m columns, matching the input matrix or the 1x1
        ' literal.
        j = New Double(p.m - 1, p.K1.Length \ p.m - 1) {}
        ' The parameters are stored inside vStatistics_ first, because the calculation calls that
        ' follow take only the function type and the data.
        vStatistics_.SetParam(y, dd)
        If isInverse Then
            vStatistics_.InvCDFFun(y, p.K1, j)
        Else
            vStatistics_.CalcFun(y, p.K1, j)
        End If
        ShowMatrix(j, 0)

        Return True
    End Function

    Private Sub DataTestFun(ByRef a As String, ByVal tp As StatFun_E)
        Dim p As Matrix = Nothing
        If GetMatrixFromVar(a, 0, p) = False Then Exit Sub

        ' Only the Kolmogorov-Smirnov and Anderson-Darling types produce output; any other tp
        ' falls through and shows nothing.
        Select Case tp
            Case StatFun_E.KolmogorovSmirnov_E
                ShowMatrix(vStatistics_.testByKolmogorovSmirnov(p.K1), 0)
            Case StatFun_E.AndersonDarling_E
                ShowMatrix(vStatistics_.testByAndersonDarling(p.K1), 0)
        End Select
    End Sub

    Private Sub NormTestByAD(ByVal a As String)
        '安德森-达林检验函数
        Dim p As Matrix = Nothing
        If GetMatrixFromVar(a, 0, p) Then
            ' The whole data block and its element count go to the Anderson-Darling normality
            ' test, and the result is shown in slot 0.
            ShowMatrix(data_normTestByAndersonDarling(p.K1(0, 0), p.K1.Length), 0)
        End If
    End Sub

    Private Sub NormTestByKS(ByVal a As String)
        '使用柯尔莫戈罗夫-斯米诺夫方法测试数据是否满足正态分布
        Dim p As Matrix = Nothing
        If GetMatrixFromVar(a, 0, p) Then
            ' The Kolmogorov-Smirnov normality test receives the data the same way, and its result
            ' is shown in slot 0.
            ShowMatrix(data_normTestByKolmogorovSmirnov(p.K1(0, 0), p.K1.Length), 0)
        End If
    End Sub

    Private Sub DataGetPeak(ByVal a As String, ByVal isUp As Boolean)
        '返回所有满足条件的极大值或者极小值
        Dim p As Matrix = Nothing
        If GetMatrixFromVar(a, 0, p) = False Then Exit Sub

        Dim x(0) As Double
        Dim y(0) As Double
        ' The buffers are sized Length \ 3 + 2 elements. For 10 values, the upper bound is 10 \ 3
        ' + 1 = 4, giving 5 slots for positions and 5 for values.
        x = New Double((p.K1.Length \ 3) + 1) {}
        y = New Double(x.Length - 1) {}
        Dim flag As Byte
        If isUp Then
            flag = 1
        Else
            flag = 0
        End If
        ' The flag is 1 for maxima and 0 for minima. The return value is the number of points
        ' written into x and y.
        Dim a1 As Integer = data_getPeakData(p.K1(0, 0), p.K1.Length, x(0), y(0), flag)

        If a1 = 0 Then
            DispContant("没有任何点满足", False)
        Else
            a1 = a1 - 1
            ' ReDim Preserve trims both arrays to the a1 points found, keeping their contents, so
            ' only real results are displayed.
            ReDim Preserve x(a1)
            ReDim Preserve y(a1)
            ShowMatrix(y, 0)     '显示都满足条件的极大值
            ShowMatrix(x, 1)     '显示极大值所处的位置
        End If
    End Sub

    Private Sub NormTestBySW(ByVal a As String, ByVal isSF As Boolean)
        'SW测试——夏皮罗威尔测试 
        Dim p As Matrix = Nothing
        If GetMatrixFromVar(a, 0, p) = False Then Exit Sub
        Dim num As Integer = p.K1.Length
        ' Fewer than three elements are rejected before the Shapiro-Wilk routine is called.
        If num < 3 Then
            DispContant("矩阵变量里的元素个数不能少于3", False)
            Exit Sub
        End If

        Dim b As Double, c As Double, d As Double, e As Double
        Dim x As Byte = 0
        If isSF Then x = 1
        ' The four ByRef outputs b, c, d and e come back from the routine and are shown in slots 0
        ' to 3. The isSF switch is passed as a byte, 1 or 0.
        data_normTestByShapiroWilk(p.K1(0, 0), p.K1.Length, b, c, d, e, x)
        ShowMatrix(b, 0)
        ShowMatrix(c, 1)
        ShowMatrix(d, 2)
        ShowMatrix(e, 3)
    End Sub

    Private Sub Beta(ByVal a_ As String, ByVal b_ As String, ByVal x_ As String, ByVal name_ As String, ByVal IsType_ As Integer)
        'Beta分布模块——包括F分布,Beta分布,T分布如下:
        '1:beta(a,b,x):标准贝塔函数(缺省可以简写为beta(a,b))    
        '2:wibeta(a,b,x):当且仅当a,b等于2的n次幂时,可以将a,b的积分上限变为无穷大,此时函数简写为wibeta(a,b)
        '3:exp(a,b,x):指数函数exp(b,x)==exp(-(x-a)/b)/b
        '4:normald(x):标准高斯分布概率函数
        '5:invNormald(p):标准高斯分布的累计概率函数p求x值
        Dim i As Integer  '行
        Dim j As Integer  '列
        Dim p As Integer  '矩阵m+1行
        Dim q As Integer  '矩阵k+1列
        Dim temp As Double
        Dim b As Double
        Dim k As Integer  '矩阵索引
        ' For a scalar x_, y stays 1x1 and p and q stay 0, so every loop below visits only y(0,
        ' 0).
        Dim y As Double(,) = New Double(0, 0) {}

        ' a_ and b_ go through getSymMatrix before conversion. A value that CDbl cannot convert is
        ' reported with its text and stops the routine.
        a_ = getSymMatrix(a_)
        Dim a As Double
        Try
            a = CDbl(a_)
        Catch vErr As Exception
            DispContant("错误的数字变量:" & a_, False)
            Exit Sub
        End Try

        b_ = getSymMatrix(b_)
        Try
            b = CDbl(b_)
        Catch vErr As Exception
            DispContant("错误的数字变量:" & b_, False)
            Exit Sub
        End Try

        ' An index of -1 means x_ is not a stored matrix, so it is parsed as a single number
        ' instead.
        k = GetMathIndex(x_)    '获取矩阵索引
        If k = -1 Then
            Try
                y(0, 0) = CDbl(x_)
            Catch vErr As Exception
                DispContant("无法识别的数字或者矩阵变量:" & x_, False)
                Exit Sub
            End Try
        Else
            p = Math1(k).m
            Math1(k).GetK(y)
            ' p starts as the row count, and q becomes the last column index (Length \ rows - 1).
            ' p then becomes the last row index for the loops.
            q = y.Length \ p - 1
            p = p - 1
        End If

        If IsType_ = 1 Then   '&&&&&  beta函数  &&&&&&&&&&&&&&&&&&&&
            If a < 0.0# Or b < 0.0# Then
                DispContant("前2个参数的值不能小于0", False)
                Exit Sub
            End If

            For i = 0 To p
                For j = 0 To q
                    y(i, j) = math_ibeta(y(i, j), a, b)
                Next j
            Next i

        ElseIf IsType_ = 2 Then      'wide带上下划线的beta函数
            ' Both shape values are limited to [0, 341], and so is their sum.
            If a < 0.0# Or b < 0.0# Or a > 341.0# Or b > 341.0# Or a + b > 341.0# Then
                DispContant("前2个参数的值不能小于0,且不能大于340", False)
                Exit Sub
            End If

            ' CInt rounds to the nearest integer before halving. For a = 4 and b = 6 this gives a
            ' = 2, b = 3 and temp = 1.5, so x = 3 maps to 3 / 4.5 ≈ 0.667 before math_ibeta.
            a = CInt(a) / 2.0#
            b = CInt(b) / 2.0#

            temp = b / a
            For i = 0 To p
                For j = 0 To q
                    y(i, j) = math_ibeta(y(i, j) / (y(i, j) + temp), a, b)
                Next j
            Next i
        ElseIf IsType_ = 3 Then  '指数分布模块 (a,b的应该是第二、三个参数吧)
            'exp(a,b)==exp(-(x-a)/b)/b
            '如果没有省略第一个参数默认是a=0
            If b <= 0 Then
                DispContant("尺度参数必须大于0:" & b_, False)
                Exit Sub
            End If

            For i = 0 To p
                For j = 0 To q
                    ' For x below a, the result is exp((x - a) / b) / 2. At or above a, it is 1 -
                    ' exp(-(x - a) / b) / 2. So x = a gives 0.5, and a = 0, b = 1, x = 1 gives
                    ' about 0.816.
                    y(i, j) = (y(i, j) - a)   '(x-a)
                    If y(i, j) < 0 Then
                        y(i, j) = y(i, j) / b
                        y(i, j) = Math.Exp(y(i, j)) / 2.0#
                    Else
                        y(i, j) = y(i, j) / b
                        y(i, j) = Math.Exp(-y(i, j)) / 2
                        y(i, j) = 1.0# - y(i, j)
                    End If
                Next j
            Next i
        ElseIf IsType_ = 4 Then   '标准高斯分布函数
            For i = 0 To p
                For j = 0 To q
                    y(i, j) = math_normalDF(y(i, j))
                Next j
            Next i
        ElseIf IsType_ = 5 Then   '标准高斯分布概率函数中x的求解
            For i = 0 To p
                For j = 0 To q
                    ' One out-of-range probability stops the whole routine, so no part of the
                    ' matrix is displayed.
                    If (y(i, j) < 0.0#) Or (y(i, j) > 1.0#) Then
                        DispContant("概率p值必须在[0,1]之间,而数据" & y(i, j).ToString() & "超出了范围", False)
                        Exit Sub
                    End If
                    y(i, j) = math_invNormalDF(y(i, j))
                Next j
            Next i
        ElseIf IsType_ = 6 Then  'x平方分布累计概率函数
            'x平方分布模块——包括IX2,dispX2两个函数
            'IX2(x2,x)  p值和x的分布函数
            'dispX2(p,x2)  x的q值和p值分布函数
            a = CInt(a)
            ' a is rounded by CInt before the check, so a value of 0.6 becomes 1 and passes.
            If a < 1.0# Then
                DispContant("第二个参数(自由度)必须大于0:" & a_, False)
                Exit Sub
            End If
            For i = 0 To p
                For j = 0 To q
                    If (y(i, j) < 0.0#) Or (y(i, j) > 1.0#) Then  'X平方分布累计概率为[0,1]之间
                        ' Unlike types 5, 7 and 8, an out-of-range value here is replaced by -1
                        ' and the loop continues.
                        y(i, j) = -1.0#
                    Else
                        y(i, j) = Run_Function.X2disp(y(i, j), a)
                    End If
                Next j
            Next i
        ElseIf IsType_ = 7 Then     'X平方分布概率函数中X的求解
            a = CInt(a)
            If a < 1.0# Then
                DispContant("第二个参数(自由度)必须大于0:" & a_, False)
                Exit Sub
            End If
            For i = 0 To p
                For j = 0 To q
                    If (y(i, j) < 0.0#) Or (y(i, j) > 1.0#) Then  ' 分布概率的p值需要在[0,1]
                        DispContant("概率p值必须在[0,1]之间,而数据" & y(i, j).ToString() & "超出了范围", False)
                        Exit Sub
                    End If
                    ' Type 7 applies the same [0, 1] check as type 5 and then calls Tdisp with the
                    ' rounded a.
                    y(i, j) = Run_Function.Tdisp(y(i, j), a)
                Next j
            Next i
        ElseIf IsType_ = 8 Then   'f分布累计概率函数
            'f分布模块——只包含FdisP一个函数
            'FdisP(f,dfn,dfd) p值和F值的分布函数
            a = CInt(a)
            If a < 1.0# Then
                DispContant("第二个参数(自由度)必须大于0:" & a_, False)
                Exit Sub
            End If
            ' Both degree-of-freedom values are rounded with CInt and must be at least 1 before
            ' any element is processed.
            b = CInt(b)
            If b < 1.0# Then
                DispContant("第三个参数(自由度)必须大于0:" & b_, False)
                Exit Sub
            End If
            For i = 0 To p
                For j = 0 To q
                    If (y(i, j) < 0.0#) Or (y(i, j) > 1.0#) Then  '累计概率为[0,1]之间
                        DispContant("概率p值必须在[0,1]之间,而数据" & y(i, j).ToString() & "超出了范围", False)
                        Exit Sub
                    End If
                    y(i, j) = Run_Function.FdisP(y(i, j), a, b)
                Next j
            Next i
        ElseIf IsType_ = 9 Then
            'Betadis3(p,y,z) p值和x的分布函数
            For i = 0 To p
                For j = 0 To q
                    ' Type 9 validates neither a, b nor the data; every element goes straight to
                    ' BetaDis3.
                    y(i, j) = Run_Function.BetaDis3(y(i, j), a, b)
                Next j
            Next i
        ElseIf IsType_ = 10 Then  '二项分布,a是整数，b概率
            '第一个参数是整数,第二个参数是整数,第三个参数是概率值
            a = CInt(a)
            If a < 1 Then
                DispContant("第二个参数必须是大于0的正整数", False)
                Exit Sub
            End If
            If (b < 0.0#) Or (b > 1.0#) Then
                DispContant("第三个参数必须介于0与1之间", False)
                Exit Sub
            End If
            For i = 0 To p
                For j = 0 To q
                    ' The argument order is element, probability b, then count a. The count a is
                    ' rounded and must be at least 1, and b must lie in [0, 1].
                    y(i, j) = Run_Function.Binomial(y(i, j), b, a)
                Next j
            Next i
        ElseIf IsType_ = 11 Then  '逆算Beta函数
            'InverseBeta   第一个参数是整数,第二个参数是整数,第三个参数是概率值
            If a < 0 Then
                DispContant("第二个参数必须是大于0的正整数", False)
                Exit Sub
            End If

            If b < 0 Then
                DispContant("第三个参数必须是大于0的正整数", False)
                Exit Sub
            End If
            For i = 0 To p
                For j = 0 To q
                    y(i, j) = Run_Function.InverseBeta(a, b, y(i, j))
                    ' A result of exactly 0 is treated as a failed computation and stops the
                    ' routine without showing anything.
                    If y(i, j) = 0# Then
                        DispContant("当中计算有误", False)
                        Exit Sub
                    End If
                Next j
            Next i

        End If

        ' Any IsType_ outside 1 to 11 reaches this point with y unchanged, so the input values are
        ' shown under name_.
        ShowMatrix(y, name_)

    End Sub

    ''' <summary>
    ''' Repeatedly sums the digits until one character remains: "987" gives 24, which gives "6". An
    ''' empty string is returned as "". Any non-digit character among two or more makes CInt throw,
    ''' which also returns "".
    ''' </summary>
    Public Function NumberRoot(ByVal str As String) As String
        '计算一个字符串,比如是一个一串数字的总和
        Dim i As Integer = str.Length
        Dim j As Integer = 0

        Try
            While i > 1
                While i > 0
                    ' Mid takes one character at a time, from the last position back to the first.
                    j = j + CInt(Mid(str, i, 1))
                    i = i - 1
                End While
                str = j.ToString
                i = str.Length
                j = 0
            End While
            NumberRoot = str
        Catch vErr As Exception
            NumberRoot = ""
        End Try
    End Function

    ''' <summary>
    ''' Returns a string of exactly i decimal digits, or "" when i &lt; 1.
    ''' </summary>
    Private Function BgRand(ByVal i As Integer) As String
        '随机种子函数
        Dim m As Integer
        Dim b As String

        If i < 1 Then
            BgRand = ""
            Exit Function
        Else
            ' The generator is seeded from the tick count, so two calls made with the same tick
            ' value produce the same digits.
            Dim r As System.Random = New System.Random(My.Computer.Clock.TickCount)
            m = i
            b = ""
            i = 0
            While i < m
                ' Non-negative integers are appended until the string holds at least m characters;
                ' Mid below then cuts it to exactly m.
                b = b + r.Next.ToString
                i = b.Length
            End While
            b = Mid(b, 1, m)
            BgRand = b
        End If
    End Function


    ''' <summary>
    ''' The three angle strings select the rotations in the x-y, y-z and z-x planes. The resulting
    ''' matrices are shown as name_ followed by x, y or z.
    ''' </summary>
    Private Sub CoorTransf(ByVal x As String, ByVal y As String, ByVal z As String, ByVal xy As String, ByVal yz As String, ByVal zx As String, ByVal name_ As String)
        '实现坐标旋转,xy,yz,zx是旋转弧度,name_是平移后的坐标数据
        '如果只想做x-y坐标的平移,那么只要给出x,y矩阵,并且xy不为0即可
        Dim i As Integer
        Dim m As Integer
        Dim n As Integer
        Dim j As Integer
        Dim k As Integer  '矩阵索引

        Dim pxy As Double(,) = New Double(0, 0) {}
        Dim pyz As Double(,) = New Double(0, 0) {}
        Dim pzx As Double(,) = New Double(0, 0) {}

        ' At least two coordinates are required. Without x, both y and z must be given. With x, at
        ' least one of y or z must be given.
        If x = "" Then
            If y = "" Or z = "" Then
                DispContant("缺少坐标数据", False)
                Exit Sub
            End If
        Else
            If y = "" And z = "" Then
                DispContant("缺少坐标数据", False)
                Exit Sub
            End If
        End If

        Dim a As Double
        Try
            ' An empty angle string fails conversion and becomes 0. Any other unconvertible text
            ' is reported and stops the routine.
            a = CDbl(xy)
        Catch
            If xy <> "" Then
                DispContant("无法识别的变量:" & xy, False)
                Exit Sub
            Else
                a = 0.0#
            End If
        End Try

        Dim b As Double
        Try
            b = CDbl(yz)
        Catch
            If yz <> "" Then
                DispContant("无法识别的变量:" & yz, False)
                Exit Sub
            Else
                b = 0.0#
            End If
        End Try

        Dim c As Double
        Try
            c = CDbl(zx)
        Catch
            If zx <> "" Then
                DispContant("无法识别的变量:" & zx, False)
                Exit Sub
            Else
                c = 0.0#
            End If
        End Try


        ' m1, m2 and m3 hold row counts and stay 0 for an omitted coordinate, so they also act as
        ' presence flags for the rotation and display steps.
        Dim m1 As Integer
        Dim m2 As Integer
        Dim m3 As Integer
        If x <> "" Then
            k = GetMathIndex(x)    '获取矩阵索引
            If k = -1 Then
                Try
                    pxy(0, 0) = CDbl(x)
                Catch
                    DispContant("无法识别的变量:" & x, False)
                    Exit Sub
                End Try
                m1 = 1
            Else
                m1 = Math1(k).m
                Math1(k).GetK(pxy)
            End If
        End If

        If y <> "" Then
            k = GetMathIndex(y)    '获取矩阵索引
            If k = -1 Then
                Try
                    pyz(0, 0) = CDbl(y)
                Catch
                    DispContant("无法识别的变量:" & y, False)
                    Exit Sub
                End Try
                m2 = 1
            Else
                m2 = Math1(k).m
                Math1(k).GetK(pyz)
            End If
        End If

        If z <> "" Then
            k = GetMathIndex(z)    '获取矩阵索引
            If k = -1 Then
                Try
                    pzx(0, 0) = CDbl(z)
                Catch
                    DispContant("无法识别的变量:" & z, False)
                    Exit Sub
                End Try
                m3 = 1
            Else
                m3 = Math1(k).m
                Math1(k).GetK(pzx)
            End If
        End If

        Dim tmp As Double
        Dim f1 As Double
        Dim f2 As Double
        ' The rotations run in the order x-y, then z-x, then y-z. Each one works on the values
        ' already changed by the previous step, so changing the order changes the result.
        If m1 > 0 Then   'x矩阵不为空
            If m2 > 0 Then  'y矩阵不为空
                ' The row counts and the total element counts must both match; otherwise the
                ' paired element-by-element update would pair the wrong entries.
                If m2 <> m1 Or pxy.Length <> pyz.Length Then
                    DispContant("x,y坐标矩阵维数不对应:" & x & "、" & y, False)
                    Exit Sub
                End If

                f1 = math_sin(a)
                f2 = math_cos(a)
                m = pxy.Length \ m1 - 1
                n = m1 - 1
                For i = 0 To n
                    For j = 0 To m
                        ' With f1 = math_sin(a) and f2 = math_cos(a), each point (x, y) becomes
                        ' (f2·x + f1·y, f2·y − f1·x). tmp keeps the new x until y has been
                        ' computed from the old x.
                        tmp = f2 * pxy(i, j) + f1 * pyz(i, j)
                        pyz(i, j) = f2 * pyz(i, j) - f1 * pxy(i, j)
                        pxy(i, j) = tmp
                    Next j
                Next i
            End If

            If m3 > 0 Then
                If m3 <> m1 Or pxy.Length <> pzx.Length Then
                    DispContant("x,z坐标矩阵维数不对应:" & x & "、" & z, False)
                    Exit Sub
                End If
                f1 = math_sin(c)
                f2 = math_cos(c)

                m = pxy.Length \ m1 - 1
                n = m1 - 1
                For i = 0 To n
                    For j = 0 To m
                        ' The same scheme in the z-x plane uses angle c: z takes the f2·z + f1·x
                        ' term and x takes f2·x − f1·z.
                        tmp = f2 * pzx(i, j) + f1 * pxy(i, j)
                        pxy(i, j) = f2 * pxy(i, j) - f1 * pzx(i, j)
                        pzx(i, j) = tmp
                    Next j
                Next i
            End If
        End If


        ' The y-z rotation runs only when both y and z were given, and it uses angle b.
        If (m2 > 0) And (m3 > 0) Then
            If (pyz.Length <> pzx.Length) Or (m2 <> m3) Then
                DispContant("y,z坐标矩阵维数不对应:" & y & "、" & z, False)
                Exit Sub
            End If

            f1 = math_sin(b)
            f2 = math_cos(b)
            m = pyz.Length \ m2 - 1
            n = m2 - 1
            For i = 0 To n
                For j = 0 To m
                    tmp = f2 * pyz(i, j) + f1 * pzx(i, j)
                    pzx(i, j) = f2 * pzx(i, j) - f1 * pyz(i, j)
                    pyz(i, j) = tmp
                Next j
            Next i

        End If

        Dim q As String
        ' Only the coordinates that were supplied are displayed, each under name_ with the axis
        ' letter appended.
        If (m1 > 0) Then
            q = name_ & "x"
            ShowMatrix(pxy, q)
        End If

        If (m2 > 0) Then
            q = name_ & "y"
            ShowMatrix(pyz, q)
        End If

        If (m3 > 0) Then
            q = name_ & "z"
            ShowMatrix(pzx, q)
        End If

    End Sub


End Class
