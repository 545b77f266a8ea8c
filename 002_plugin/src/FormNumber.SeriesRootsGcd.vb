' Numeric commands for a calculator form: series expansion by text substitution, time parsing for
' a shutdown timer, a diagonal solver, rational fitting, big-integer gcd and congruence solving,
' image-to-HSV conversion, big-integer expressions and fixed-point root iteration driven by a
' script template. Most commands first replace an argument with the first string stored under that
' name in the symbol table SymValue_, or look it up as a matrix in Math1. Parsing errors are
' reported through DispContant and end the command early. Results go either to the output names in
' Names, via SymIndex, ArryValue.Add and DispSyms, or to numbered result slots through ShowMatrix.
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Text
Imports MathSword
Imports System.Drawing.Drawing2D




Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form


#Region "数值计算"
  

    ''' <summary>
    ''' 级数求和
    ''' </summary>
    ''' <param name="f">表达式</param>
    ''' <param name="varName">变量名,例如:i</param>
    ''' <param name="n_Start">求和起点</param>
    ''' <param name="n_End">求和终点</param>
    ''' <param name="np">n的求和系数</param>
    ''' <param name="Type_">求和类型，0代表超等比级数</param>
    Private Sub SymSumMul(ByVal f As String, ByVal varName As String, ByVal n_Start As String, ByVal n_End As String, ByVal np As String, ByRef Type_ As String)
        ' Builds one expression string rather than a number. Type_ 0 joins terms with "+" and
        ' Type_ 1 joins them with "*". For f="a", variable "a", range 1..3: np 1 gives
        ' "(a1+a2+a3)", np 2 gives "((a1)^2+(a2)^2+(a3)^2)", and type 1 with np 2 gives
        ' "(((a1)*(a2)*(a3))^2)".
        Dim index As Integer

        Dim iMaxQty, iMinQty, I1, Hang As Integer
        Dim Lbound, Ubound As Integer
        Dim DistanceCount As Integer
        Dim np_ As Double
        Dim f2, fi As String
        Dim varNames(0) As String
        '获取变量名
        index = GetSymIndex(f)
        ' A name found in the symbol table is replaced by its first stored string, so f and
        ' varName may be given either literally or as symbol variables.
        If index <> -1 Then
            f = SymValue_(index).ArryValue.Item(0)
        End If
        index = GetSymIndex(varName)
        If index <> -1 Then
            varName = SymValue_(index).ArryValue.Item(0)
        End If

        '获取起点
        n_Start = getSymMatrix(n_Start)
        ' CInt rounds fractional text and throws on non-numeric text; a throw and a negative value
        ' both give the same message.
        Try
            Lbound = CInt(n_Start)
            If Lbound < 0 Then
                DispContant("第3个参数有误", False)
                Exit Sub
            End If
        Catch ex As Exception
            DispContant("第3个参数有误", False)
            Exit Sub
        End Try

        '获取终点
        n_End = getSymMatrix(n_End)
        Try
            Ubound = CInt(n_End)
            If Ubound < 0 Then
                DispContant("第4个参数有误", False)
                Exit Sub
            End If
        Catch ex As Exception
            DispContant("第4个参数有误", False)
            Exit Sub
        End Try

        'n的系数
        np = getSymMatrix(np)
        Try
            np_ = CDbl(np)
        Catch ex As Exception
            DispContant("第5个参数有误", False)
            Exit Sub
        End Try

        ' Reversed bounds are swapped, so 5..2 expands 2..5. iMinQty and iMaxQty keep the range
        ' because Lbound is used up by the loops below.
        If Lbound > Ubound Then
            index = Ubound
            Ubound = Lbound
            Lbound = index
        End If
        iMinQty = Lbound
        iMaxQty = Ubound


        ' Several comma-separated variable names are allowed, and each one gets the term index
        ' appended in every term.
        varNames = varName.Split(",")
        DistanceCount = varNames.Length - 1


        If np_ = 0 Then
            If CDbl(Type_) = 0 Then
                f = "0"
            ElseIf CDbl(Type_) = 1 Then
                f = "1"
            End If
        Else
            If CDbl(Type_) = 0 Then
                f2 = f
                f = ""

                ' The word boundaries stop partial matches, so variable "i" leaves "sin" alone,
                ' while at index 2 "i^2" becomes "i2^2".
                If np_ = 1 Then
                    While Lbound <= Ubound
                        fi = f2
                        For index = 0 To DistanceCount
                            fi = RegReplace(fi, "\b" & varNames(index) & "\b", varNames(index) & Lbound.ToString)
                        Next
                        f = f & fi & "+"
                        Lbound += 1
                    End While
                    ' Turns "+-" into "-" when a term starts with a minus sign.
                    f = f.Replace("+-", "-")
                Else
                    ' A negative exponent is parenthesised, so np -1 appends ")^(-1)" to every
                    ' term.
                    If np_ < 0 Then
                        np = "(" & np_.ToString & ")"
                    Else
                        np = np_.ToString
                    End If
                    np = ")^" & np
                    While Lbound <= Ubound
                        fi = f2
                        For index = 0 To DistanceCount
                            fi = RegReplace(fi, "\b" & varNames(index) & "\b", varNames(index) & Lbound.ToString)
                        Next
                        f = f & "(" & fi & np & "+"
                        Lbound += 1
                    End While
                End If
                ' After the swap the range has at least one term, so there is always a trailing
                ' "+" to trim before the result is wrapped in parentheses.
                f = "(" & Mid(f, 1, f.Length - 1) & ")"
            ElseIf CDbl(Type_) = 1 Then
                f2 = f
                f = ""
                While Lbound <= Ubound
                    fi = f2
                    For index = 0 To DistanceCount
                        fi = RegReplace(fi, "\b" & varNames(index) & "\b", varNames(index) & Lbound.ToString)
                    Next
                    f = f & "(" & fi & ")*"
                    Lbound += 1
                End While
                f = "(" & Mid(f, 1, f.Length - 1) & ")"
                If np_ <> 1 Then
                    f = "(" & f & "^"
                    If np_ > 0 Then
                        f = f & np_.ToString & ")"
                    Else
                        f = f & "(" & np_.ToString & "))"
                    End If
                End If
            End If
        End If


        ' Output names after the first receive the generated variable list, for example "a1,a2,a3"
        ' for range 1..3. The loop stops when Names runs out.
        index = SymIndex(Names(0))
        SymValue_.Item(index).ArryValue.Add(f)
        DispSyms(index)
        For I1 = 1 To varNames.Length
            If Names.Length <= I1 Then
                Exit For
            End If
            f = ""
            For Hang = iMinQty To iMaxQty
                f = f & varNames(I1 - 1) & Hang.ToString & ","
            Next
            index = SymIndex(Names(I1))
            SymValue_.Item(index).ArryValue.Add(Mid(f, 1, f.Length - 1))
            DispSyms(index)
        Next
    End Sub

    ''' <summary>
    ''' 闭合时间(时:分:秒)
    ''' </summary>
    ''' <param name="Hour0">小时变量</param>
    ''' <param name="Minute0">分钟变量</param>
    ''' <param name="Second0">秒数变量</param>
    Public Function CloseTimeT(ByVal obj As String, ByRef Hour0 As Integer, ByRef Minute0 As Integer, ByRef Second0 As Integer, ByRef IsOk As Boolean) As String
        ' Exactly three colon-separated parts are required, with hour 0-23 and minute and second
        ' 0-59. The result is not zero-padded, so "07:05:09" returns "7:5:9". Any failure zeroes
        ' all three outputs, clears IsOk and returns "0:0:0".
        obj = StrConvSK(obj)
        Dim tempN As String()
        Dim tempR As Integer
        tempN = obj.Split(":")
        If tempN.Length = 3 Then
            Try
                tempR = CInt(tempN(0))
                ' Throwing here jumps to the shared failure path after the Try block.
                If tempR < 0 Or tempR > 23 Then Throw New Exception
                Hour0 = tempR

                tempR = CInt(tempN(1))
                If tempR < 0 Or tempR > 59 Then Throw New Exception
                Minute0 = tempR

                tempR = CInt(tempN(2))
                If tempR < 0 Or tempR > 59 Then Throw New Exception
                Second0 = tempR

                IsOk = True

                Return Hour0.ToString + ":" + Minute0.ToString + ":" + Second0.ToString
            Catch ex As Exception
            End Try
        End If

        Hour0 = 0
        Minute0 = 0
        Second0 = 0
        IsOk = False


        Return "0:0:0"
    End Function

    Public Sub Timer_Tick(sender As Object, e As EventArgs)
        ' CloseTimeLength is compared with Environment.TickCount, so it is an absolute millisecond
        ' count since system start. Once it is reached, the form closes and an immediate system
        ' shutdown is started.
        If Environment.TickCount >= CloseTimeLength Then
            Me.Close()
            Process.Start("shutdown.exe", "-s -t 0")
        End If
    End Sub

    ''' <summary>
    ''' 严格对角占优A
    ''' </summary>
    ''' <param name="A">矩阵变量</param>
    ''' <param name="B">矩阵变量</param>
    Private Sub SolveSparseDiagonalLU(ByVal A As String, ByVal B As String)
        Dim varMath, VarMath2 As Matrix, index As Integer
        Dim X0(,) As Double

        ' A and B must both be matrix variables, and B must be a single column with as many rows
        ' as A.
        index = GetMathIndex(A)
        If index = -1 Then DispContant("第1个参数必须为矩阵变量", False) : Exit Sub
        varMath = Math1(index)
        index = GetMathIndex(B)
        If index = -1 Then DispContant("第2个参数必须为矩阵变量", False) : Exit Sub
        VarMath2 = Math1(index)

        If varMath.m <> VarMath2.m Then DispContant("第1、2个矩阵变量行数不一致", False) : Exit Sub
        ' K1.Length equals the row count only when the matrix has exactly one column.
        If VarMath2.m <> VarMath2.K1.Length Then DispContant("第2个参数必须为列数为1的矩阵变量", False) : Exit Sub

        ReDim X0(VarMath2.m - 1, 0)

        ' The return code drives the messages: 0 means singular, -1 a bad storage format and -2
        ' too few rows. Any other value shows X0 in slot 0.
        index = Run_Function.Math_DiagSolve(varMath.K1, VarMath2.K1, X0)

        If index = 0 Then DispContant("此矩阵奇异,无法进行LU分解求解", False) : Exit Sub
        If index = -1 Then DispContant("第1个参数存储格式有误", False) : Exit Sub
        If index = -2 Then DispContant("第1个参数行数太少,不建议使用本函数", False) : Exit Sub
        ShowMatrix(X0, 0)

    End Sub
#End Region

    ''' <summary>
    ''' 任意函数拟合
    ''' </summary>
    ''' <param name="Type_">1:有理函数拟合</param>
    Private Sub ArbitraryFunction(ByVal x0 As String, ByVal y0 As String, ByVal m0 As String, ByVal n0 As String, ByRef Type_ As Short)
        ' x and y must be matrices of the same shape. m and n are non-negative integers that size
        ' the two coefficient rows, and only Type_ 1 calls RationalFit, passing y before x.
        Dim m, n, index, index2 As Integer
        Dim K1(,) As Double, K2(,) As Double, message As Double

        index = GetMathIndex(x0)
        If index = -1 Then DispContant("第1个参数必须为矩阵变量", False) : Exit Sub
        index2 = GetMathIndex(y0)
        If index2 = -1 Then DispContant("第2个参数必须为矩阵变量", False) : Exit Sub
        If Math1(index).m <> Math1(index2).m Or Math1(index).K1.Length <> Math1(index2).K1.Length Then _
            DispContant("第1、2个矩阵变量维数不正确", False) : Exit Sub

        m0 = getSymMatrix(m0)
        Try
            m = CInt(m0)
            If m < 0 Then DispContant("第3个参数不能小于0", False) : Exit Sub
        Catch ex As Exception
            DispContant("第3个参数有误", False) : Exit Sub
        End Try

        n0 = getSymMatrix(n0)
        Try
            n = CInt(n0)
            If n < 0 Then DispContant("第4个参数不能小于0", False) : Exit Sub
        Catch ex As Exception
            DispContant("第4个参数有误", False) : Exit Sub
        End Try

        ' Upper bounds are inclusive, so m=2 gives three coefficients in the first row. Slot 2
        ' shows the value RationalFit returns.
        ReDim K1(0, m)
        ReDim K2(0, n)

        If Type_ = 1 Then
            message = Run_Function.RationalFit(Math1(index2).K1, Math1(index).K1, K1, K2)
        End If
        ShowMatrix(K1, 0)
        ShowMatrix(K2, 1)
        ShowMatrix(message, 2)

    End Sub

    ''' <summary>
    ''' var needs at least two entries because var(1) is read unconditionally. BigNumberGet turns
    ''' each argument into a digit string plus a sign flag (true when greater than 0), and
    ''' BigNumberGetArry converts that string into a Long array. Type_ 1 runs extended gcd on two
    ''' values; Type_ 2 uses three.
    ''' </summary>
    Private Sub BigNumberGCD(ByVal var() As String, ByRef Type_ As Short)
        Dim N_Distance As Integer
        N_Distance = var.Length - 1
        Dim N As Integer
        Dim flag(N_Distance) As Boolean '指示是否大于0
        Dim flag0, flag1 As Boolean
        Dim str0 As String = "", yi As Integer
        Dim Value1(), Value2(), Value3(), Value4(), Value5(), Value6() As Long


        For N = 0 To N_Distance
            yi = GetSymIndex(var(N))
            If yi <> -1 Then
                var(N) = SymValue_.Item(yi).ArryValue.item(0)
            End If
        Next

        ' Pre-sizing the arrays means Value3 exists even when only two arguments are given.
        ReDim Value1(0), Value2(0), Value3(0)
        ReDim Value4(0), Value5(0), Value6(0)

        If Run_Function.BigNumberGet(var(0), str0, "", flag(0)) = False Then
            DispContant("第1个参数有误", False) : Exit Sub
        End If
        Run_Function.BigNumberGetArry(str0, Value1)
        If Run_Function.BigNumberGet(var(1), str0, "", flag(1)) = False Then
            DispContant("第2个参数有误", False) : Exit Sub
        End If
        Run_Function.BigNumberGetArry(str0, Value2)

        If var.Length > 2 Then
            If Run_Function.BigNumberGet(var(2), str0, "", flag(2)) = False Then
                DispContant("第3个参数有误", False) : Exit Sub
            End If
            Run_Function.BigNumberGetArry(str0, Value3)
        End If

        If Type_ = 1 Then
            '运算
            Run_Function.BigNumberExtendGCD(Value1, Value2, Value4, Value5, Value6, flag0, flag1)
            ' The first coefficient's sign flag is inverted when the first input was not positive.
            ' The gcd in Value6 is always shown with a positive sign.
            If flag(0) = False Then flag0 = Not flag0
            Call BigNumberGCD_Call_Disp(Value4, flag0, Names(0))
            If Names.Length > 1 Then
                If flag(1) = False Then flag1 = Not flag1
                Call BigNumberGCD_Call_Disp(Value5, flag1, Names(1))
                If Names.Length > 2 Then
                    Call BigNumberGCD_Call_Disp(Value6, True, Names(2))
                End If
            End If
        ElseIf Type_ = 2 Then
            yi = Run_Function.BigNumberIndeterminateEquation21(Value1, Value2, Value3, flag(0), flag(1), flag(2), Value4, Value5, flag0, flag1)
            ' A result of 0 from the solver puts 0 in slot 0 and stops. Otherwise slot 0 gets 1,
            ' and the two solution values go to the second and third output names when those
            ' exist.
            If yi = 0 Then
                ShowMatrix(0, 0)
            Else
                ShowMatrix(1, 0)
                If Names.Length > 1 Then
                    Call BigNumberGCD_Call_Disp(Value4, flag0, Names(1))
                    If Names.Length > 2 Then
                        Call BigNumberGCD_Call_Disp(Value5, flag1, Names(2))
                    End If
                End If
            End If


        End If

    End Sub
    ''' <summary>
    ''' x holds nine-digit limbs with the least significant first. The top limb is printed as is and
    ''' each lower limb is left-padded to nine digits, so {5, 1} becomes "1000000005". A minus sign
    ''' is added only to a non-zero result.
    ''' </summary>
    Private Sub BigNumberGCD_Call_Disp(ByRef x() As Long, ByRef IsOver0 As Boolean, ByRef symName As String)
        Dim Value6 As Integer = x.Length - 1
        Dim str0 As String = x(Value6).ToString()
        Dim temp100 As String
        While Value6 > 0
            Value6 -= 1
            temp100 = x(Value6).ToString
            str0 = str0 & StrDup(9 - temp100.Length, "0") & temp100
        End While


        If IsOver0 = False And str0 <> "0" Then
            str0 = "-" & str0
        End If
        Value6 = SymIndex(symName)
        SymValue_.Item(Value6).ArryValue.add(str0)
        DispSyms(Value6)

    End Sub


    Private Sub ImageToHSV(ByVal img As String)
        Dim Image1 As Bitmap = Nothing

        ' When the argument cannot be resolved to a bitmap, nothing is shown.
        If GetImageFromString(img, Image1) Then
            Dim h(0, 0), S(0, 0), v(0, 0) As Double
            Run_Function.ImageToHSV(Image1, h, S, v)
            ShowMatrix(h, 0)
            ShowMatrix(S, 1)
            ShowMatrix(v, 2)
        End If
    End Sub

    Private Sub BgIntegerExpression(ByVal f As String)
        Dim index As Integer

        index = GetSymIndex(f)
        If index <> -1 Then
            f = SymValue_.Item(index).ArryValue.Item(0)
        End If

        ' BgExpressRun returns an empty string for an expression it cannot evaluate.
        f = Run_Function.BgExpressRun(f)
        If f = "" Then
            DispContant("错误的表达式", False)
            Exit Sub
        End If

        index = SymIndex(Names(0))
        SymValue_.Item(index).ArryValue.Add(f)
        DispSyms(index)
    End Sub


    Public Sub SolveRootIteration(ByVal f As String, ByVal x As String, ByVal x0 As String, ByVal LoopN As String, ByVal Error_ As String)
        Dim f2, script, Expressions(), varNames() As String
        Dim x1() As Double
        Dim index, N, N2, LoopN_ As Integer
        Dim ErrorValue As Double
        Dim SolveRootValue(,) As Double, ResultString As String

        ' Fixed-point iteration: each expression is read as the new value of its variable. The
        ' SolveRootIteration.sym template in the application directory has placeholders filled in,
        ' and RunCode executes the result.
        f2 = ApplicationDirectoryName & "SolveRootIteration.sym"
        If My.Computer.FileSystem.FileExists(f2) = False Then
            DispContant("文件丢失:" & f2, False)
            Exit Sub
        End If

        index = GetSymIndex(f)
        If index <> -1 Then
            f = SymValue_.Item(index).ArryValue.Item(0)
        End If

        index = GetSymIndex(x)
        If index <> -1 Then
            x = SymValue_.Item(index).ArryValue.Item(0)
        End If

        ' Trims leading and trailing commas, with index tracking the length so at least one
        ' character always remains.
        index = f.Length
        While f.StartsWith(",") And index > 1
            index -= 1
            f = Mid(f, 2, index)
        End While
        While f.EndsWith(",") And index > 1
            index -= 1
            f = Mid(f, 1, index)
        End While

        index = x.Length
        While x.StartsWith(",") And index > 1
            index -= 1
            x = Mid(x, 2, index)
        End While
        While x.EndsWith(",") And index > 1
            index -= 1
            x = Mid(x, 1, index)
        End While

        varNames = x.Split(",")
        N = varNames.Length - 1

        For index = 0 To N
            ' Variables are renamed by position before the split, so with x="a,b" the text "a+b"
            ' becomes "sk_x(0)+sk_x(1)".
            f = RegReplace(f, "\b" & varNames(index) & "\b", "sk_x(" & index.ToString & ")")
        Next

        Expressions = f.Split(",")
        ReDim x1(0)

        N = Expressions.Length
        ' There must be exactly one expression per variable.
        If varNames.Length <> N Then
            DispContant("第1(表达式个数)、2(变量个数)参数不对应", False) : Exit Sub
        End If
        index = GetMathIndex(x0)
        N -= 1
        ReDim x1(N)
        ' A 1x1 matrix is copied to every variable. A larger matrix is read row by row until N+1
        ' values are filled, so [1 2;3 4] with three variables gives 1,2,3. A non-matrix argument
        ' is parsed as one number and copied to all.
        If index <> -1 Then
            If Math1(index).K1.Length = 1 Then
                For N2 = 0 To N
                    x1(N2) = Math1(index).K1(0, 0)
                Next
            Else '多个值
                If Math1(index).K1.Length < N + 1 Then
                    DispContant("第3个变量初始化值太少", False) : Exit Sub
                End If
                Dim bRow, eRow As Integer
                bRow = Math1(index).m - 1
                ' The column count is derived as the total element count divided by the row count.
                eRow = Math1(index).K1.Length \ Math1(index).m - 1
                N2 = 0
                For I1 As Integer = 0 To bRow
                    For j As Integer = 0 To eRow
                        x1(N2) = Math1(index).K1(I1, j)
                        N2 += 1
                        If N2 > N Then
                            GoTo Label
                        End If
                    Next
                Next

            End If
        Else
            Try
                x1(0) = CDbl(x0)
            Catch ex As Exception
                DispContant("第3个变量无法识别", False) : Exit Sub
            End Try
            For N2 = 1 To N
                x1(N2) = x1(0)
            Next
        End If
Label:
        LoopN = getSymMatrix(LoopN)
        Try
            ' The absolute value of the iteration limit is used, with 1024 when the text does not
            ' parse. The error bound falls back to 1e-16 in the same way.
            LoopN_ = Math.Abs(CInt(LoopN))
        Catch ex As Exception
            LoopN_ = 1024
        End Try
        '获取误差上界
        Error_ = getSymMatrix(Error_)
        Try
            ErrorValue = Math.Abs(CDbl(Error_))
        Catch ex As Exception
            ErrorValue = 0.0000000000000001
        End Try


        ' x collects the initial assignments "x0(i)=value". Each iteration body computes temp from
        ' expression i, adds its squared change to TempErro, and stores it in sk_x(i) at once, so
        ' later expressions in the same pass already see the updated earlier values.
        x = ""
        f = "TempErro=0" & vbCrLf
        For index = 0 To N
            x = x & "x0(" & index.ToString & ")=" & x1(index).ToString & vbCrLf
            f = f & "temp=" & ModuleFun.GetShortFunctionExpress(Expressions(index)) & vbCrLf
            f = f & "TempErro=TempErro+(temp-sk_x(" & index.ToString & "))^2" & vbCrLf
            f = f & "sk_x(" & index.ToString & ")=temp" & vbCrLf


        Next


        script = My.Computer.FileSystem.ReadAllText(f2, System.Text.Encoding.Default)
        ' Placeholders are replaced case-insensitively. @n receives N, which is the highest index,
        ' not the variable count.
        script = RegReplace(script, "(?i)@n", N.ToString)
        script = RegReplace(script, "(?i)@f", f)
        script = RegReplace(script, "(?i)@x", x)


        script = RegReplace(script, "(?i)@L", LoopN_.ToString)
        script = RegReplace(script, "(?i)@E", ErrorValue.ToString)

        ' An empty script result is treated as failure. Otherwise the result is a comma-separated
        ' list of N+1 solution values followed by three scalars.
        ResultString = RunCode(script, False)
        If ResultString = "" Then DispContant("请仔细检查输入的表达式或变量是否有误", False) : Exit Sub

        varNames = ResultString.Split(",")
        ReDim SolveRootValue(0, N)
        For index = 0 To N
            SolveRootValue(0, index) = CDbl(varNames(index))
        Next
        ' After this increment N equals the variable count, so varNames(N) through varNames(N+2)
        ' are the three trailing scalars shown in slots 1-3.
        N += 1
        ShowMatrix(SolveRootValue, 0)
        ShowMatrix(CDbl(varNames(N)), 1)
        ShowMatrix(CDbl(varNames(N + 1)), 2)
        ShowMatrix(CDbl(varNames(N + 2)), 3)

    End Sub

    ''' <summary>
    '''  线性同余方程组 
    ''' </summary>
    Public Sub BgLineCongEquation(ByVal a() As String)
        ' Every argument must be exactly three comma-separated runs of digits, such as "2,3,5",
        ' with no sign or spaces. Each triple is split into the matching elements of A1, A2 and
        ' A3.
        Dim N_Distance, N, index As Integer
        N_Distance = a.Length - 1
        Dim A1(N_Distance), A2(N_Distance), A3(N_Distance) As ClassBgInteger
        Dim M, M_Inverse, x, BigNumberMinCongruence As New ClassBgInteger
        Dim arry1(2) As String
        Dim Reg As New System.Text.RegularExpressions.Regex("\d+,\d+,\d+")

        For N = 0 To N_Distance
            index = GetSymIndex(a(N))
            If index <> -1 Then
                a(N) = SymValue_.Item(index).ArryValue.item(0)
            End If
            ' The first match's text equals the argument only when the whole argument matches the
            ' pattern.
            If Reg.Match(a(N)).Value <> a(N) Then
                DispContant("第" & (N + 1).ToString & "参数格式有误", False)
                Exit Sub
            End If

            arry1 = a(N).Split(","c)
            A1(N) = New ClassBgInteger
            Run_Function.BigNumberGetArry(arry1(0), A1(N).Value)
            A2(N) = New ClassBgInteger
            Run_Function.BigNumberGetArry(arry1(1), A2(N).Value)
            A3(N) = New ClassBgInteger
            Run_Function.BigNumberGetArry(arry1(2), A3(N).Value)
        Next


        ' The least solution is stored only when the solver returns True. M, M_Inverse and x are
        ' written to the further output names whether or not it succeeded.
        If Run_Function.BgLinearCongruenceEquation(A1, A2, A3, M, M_Inverse, x, BigNumberMinCongruence) Then

            index = SymIndex(Names(0))
            SymValue_.Item(index).ArryValue.Add(Run_Function.BigNumberToString(BigNumberMinCongruence.Value))
            DispSyms(index)

        End If

        If Names.Length > 1 Then
            index = SymIndex(Names(1))
            SymValue_.Item(index).ArryValue.Add(Run_Function.BigNumberToString(M.Value))
            DispSyms(index)

            If Names.Length > 2 Then
                index = SymIndex(Names(2))
                SymValue_.Item(index).ArryValue.Add(Run_Function.BigNumberToString(M_Inverse.Value))
                DispSyms(index)

                If Names.Length > 3 Then
                    index = SymIndex(Names(3))
                    SymValue_.Item(index).ArryValue.Add(Run_Function.BigNumberToString(x.Value))
                    DispSyms(index)
                End If
            End If
        End If
    End Sub
End Class
