' Turns the text arguments of the linear, integer and matrix optimisation commands into numeric
' arrays, calls a solver, and prints the results with ShowMatrix and DispContant. LineProg is the
' main path. It replaces each variable name with an index token and puts products into one form
' with LinProgCall as a Regex evaluator. It then reads each constraint into a row of coefficients
' with a right-hand side, shifts variables by their lower bounds, and adds slack columns and
' upper-bound rows before calling Run_Function. Matrix arguments are looked up by name in the
' shared Math1 table through GetMathIndex, and symbols through SymValue_. Errors are reported with
' DispContant followed by an early exit, and a second result is written only when Names holds more
' than one entry.
Imports System.Math
Imports System.Text.RegularExpressions
Imports TalteVio
Imports ExcelFunction

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' IsIntType 1 sends the problem to LinProgRegInt with integer flags and a starting objective
    ''' value, and 0 sends it to LinProgReg. Every constraint ends up as coefficients·x ≤ rhs, or =
    ''' rhs, before either call.
    ''' </summary>
    Public Sub LineProg(ByVal f As String, ByVal c As String, ByVal x As String, ByVal x_down As String, ByVal x_up As String, ByVal x_int As String, ByVal f_min As String, ByRef IsIntType As Short)
        Dim t, i, j, r, c_int As Integer
        Dim x_ As Matrix
        '现规定系数矩阵不能为符号矩阵
        Dim xx_down() As Double = New Double(0) {}
        Dim xx_up() As Double = New Double(0) {}
        Dim x_0, min As Double
        Dim isInt0() As Boolean = New Boolean(0) {}
        ' isInt1 marks columns with no entry to respect in xx_up; isInt0 holds the per-variable
        ' flags read from the sixth argument.
        Dim isInt1() As Boolean = New Boolean(0) {}
        ' Each of the first three arguments may name a stored symbol, and its first value then
        ' replaces the text.
        i = GetSymIndex(f)
        If i <> -1 Then f = SymValue_(i).ArryValue.Item(0) '进行符号替换
        i = GetSymIndex(c)
        If i <> -1 Then c = SymValue_(i).ArryValue.Item(0) '进行符号替换
        i = GetSymIndex(x)
        If i <> -1 Then x = SymValue_(i).ArryValue.Item(0) '进行符号替换
        ' Collapsing repeated commas leaves empty entries only at the ends, which the lines below
        ' trim.
        c = RegReplace(c, ",+", ",")
        x = RegReplace(x, ",+", ",")
        ' Both spellings of ≥ and ≤ become a single character, because the splitting below takes
        ' exactly one character as the operator when it uses Mid(c, pos + 2, ...).
        c = c.Replace(">=", ">").Replace("=>", ">").Replace("≥", ">")
        c = c.Replace("<=", "<").Replace("=<", "<").Replace("≤", "<")
        If c.Length = 1 Then DispContant("第2个参数有误", False) : Exit Sub
        If c.StartsWith(",") Then c = Mid(c, 2, c.Length - 1)
        If c.EndsWith(",") Then c = Mid(c, 1, c.Length - 1)
        ' A variable list that is only a comma falls back to a single variable named x.
        If x.StartsWith(",") Then
            If x.Length = 1 Then
                x = "x"
            Else
                x = Mid(x, 2, x.Length - 1)
            End If
        End If
        If x.EndsWith(",") Then x = Mid(x, 1, x.Length - 1)
        Dim temp() As String = x.Split(",")
        Dim take_Num As Integer = temp.Length - 1
        Dim exp As Double
        Dim lim_small, lim_big As String
        Dim pos As Integer
        ' r1 matches one product term with an optional leading minus, such as 3*#0 or -#1*2, and
        ' stops at operators and commas.
        Dim r1 As New Regex("-*[^-\+\*\=<>,]+\*[^-\+\*\=<>,]+")
        ' Putting + before each minus lets the later Split on + keep each sign with its term, so
        ' 2*x-y becomes 2*x+-y.
        c = c.Replace("-", "+-")
        f = f.Replace("-", "+-")
        ' Each variable name, matched on word boundaries, becomes #j, where j is its position in
        ' the list; for x,y the names become #0 and #1.
        For j = 0 To take_Num
            c = RegReplace(c, "\b" & temp(j) & "\b", "#" & j.ToString)
            f = RegReplace(f, "\b" & temp(j) & "\b", "#" & j.ToString)
        Next
        ' The parsing loops below rely on every product having the form #j*k with any sign on k.
        c = r1.Replace(c, AddressOf LinProgCall)
        f = r1.Replace(f, AddressOf LinProgCall)

        Dim limit() As String = c.Split(",")
        Dim lim_num As Integer = limit.Length - 1
        ' lim_equal marks rows written with =, cx holds one coefficient row per constraint, x_Free
        ' holds its right-hand side, and f_x holds the objective coefficients.
        Dim lim_equal(lim_num) As Boolean
        Dim cx(lim_num, take_Num) As Double
        Dim x_Free(lim_num) As Double
        Dim f_x(take_Num) As Double
        Try
            For i = 0 To lim_num
                c = limit(i)
                ' With >, the text before the operator is the larger side; with < or = it is the
                ' smaller side. A constraint with no operator is read as expression ≤ 0.
                pos = c.IndexOf(">")
                If pos <> -1 Then
                    lim_equal(i) = False
                    lim_big = Mid(c, 1, pos)
                    lim_small = Mid(c, pos + 2, c.Length - pos - 1)
                Else
                    pos = c.IndexOf("<")
                    If pos <> -1 Then
                        lim_equal(i) = False
                        lim_small = Mid(c, 1, pos)
                        lim_big = Mid(c, pos + 2, c.Length - pos - 1)
                    Else
                        pos = c.IndexOf("=")
                        If pos <> -1 Then
                            lim_equal(i) = True
                            lim_small = Mid(c, 1, pos)
                            lim_big = Mid(c, pos + 2, c.Length - pos - 1)
                        Else
                            lim_small = c
                            lim_big = "0"
                            lim_equal(i) = False
                        End If
                    End If
                End If
                ' Each row is stored as smaller-side variables minus larger-side variables ≤
                ' larger-side constants minus smaller-side constants. For example, #0*2+#1<4 gives
                ' cx(i,0)=2, cx(i,1)=1 and x_Free(i)=4.
                If lim_small.StartsWith("+") Then lim_small = Mid(lim_small, 2, lim_small.Length - 1)
                If lim_big.StartsWith("+") Then lim_big = Mid(lim_big, 2, lim_big.Length - 1)
                temp = lim_small.Split("+")
                For j = 0 To temp.Length - 1
                    c = temp(j)
                    pos = c.IndexOf("*")
                    If pos = -1 Then
                        ' A bare token has coefficient ±1, and text without # is a constant that
                        ' moves to the right-hand side with its sign flipped.
                        If c.StartsWith("-#") Then
                            cx(i, CType(Mid(c, 3, c.Length - 2), Integer)) -= 1
                        ElseIf c.StartsWith("#") Then
                            cx(i, CType(Mid(c, 2, c.Length - 1), Integer)) += 1
                        Else
                            x_Free(i) -= CType(c, Double)
                        End If
                    Else
                        ' In #j*k the index is the digits between # and *, and the coefficient is
                        ' everything after *.
                        cx(i, CType(Mid(c, 2, pos - 1), Integer)) += CType(Mid(c, pos + 2, c.Length - pos - 1), Double)
                    End If
                Next
                ' Terms of the larger side enter with the opposite signs.
                temp = lim_big.Split("+")
                For j = 0 To temp.Length - 1
                    c = temp(j)
                    pos = c.IndexOf("*")
                    If pos = -1 Then
                        If c.StartsWith("-#") Then
                            cx(i, CType(Mid(c, 3, c.Length - 2), Integer)) += 1
                        ElseIf c.StartsWith("#") Then
                            cx(i, CType(Mid(c, 2, c.Length - 1), Integer)) -= 1
                        Else
                            x_Free(i) += CType(c, Double)
                        End If
                    Else
                        cx(i, CType(Mid(c, 2, pos - 1), Integer)) -= CType(Mid(c, pos + 2, c.Length - pos - 1), Double)
                    End If
                Next
            Next
            ' The objective is parsed the same way, and its constants collect in exp, which is
            ' added to the result at the end.
            If f.StartsWith("+") Then f = Mid(f, 2, f.Length - 1)
            exp = 0
            temp = f.Split("+")
            For j = 0 To temp.Length - 1
                c = temp(j)
                pos = c.IndexOf("*")
                If pos = -1 Then
                    If c.StartsWith("-#") Then
                        f_x(CType(Mid(c, 3, c.Length - 2), Integer)) -= 1
                    ElseIf c.StartsWith("#") Then
                        f_x(CType(Mid(c, 2, c.Length - 1), Integer)) += 1
                    Else
                        exp += CType(c, Double)
                    End If
                Else
                    f_x(CType(Mid(temp(j), 2, pos - 1), Integer)) += CType(Mid(temp(j), pos + 2, temp(j).Length - pos - 1), Double)
                End If
            Next
        Catch ex As Exception
            DispContant("变量参数有误:" & ex.Message, False)
            Exit Sub
        End Try
        '直接加上矩阵，及实数
        t = take_Num + 1 + lim_num
        '较小的个数
        ReDim xx_up(t), xx_down(take_Num), isInt1(t)

        ' t is the last column index when each constraint gets one slack column after the variable
        ' columns; 2 variables and 3 constraints give t = 4. The lower bound is either one number
        ' for every variable or a matrix whose elements, read row by row, give one bound per
        ' variable.
        i = GetMathIndex(x_down)
        If i = -1 Then
            Try
                x_0 = CType(x_down, Double)
            Catch ex As Exception
                DispContant("第4个参数有误", False) : Exit Sub
            End Try
            For j = 0 To take_Num
                xx_down(j) = x_0
            Next
        Else
            x_ = Math1(i)
            ' Only the total element count is compared, so any matrix shape holding take_Num + 1
            ' elements is accepted.
            If x_.K1.Length <> take_Num + 1 Then
                DispContant("第4个参数元素个数与第3个参数不对应", False)
                Exit Sub
            End If
            c_int = 0
            For r = 0 To x_.m - 1
                For j = 0 To x_.K1.Length \ x_.m - 1
                    xx_down(c_int) = x_.K1(r, j)
                    c_int += 1
                Next
            Next
        End If
        ' "inf" leaves every variable without an upper bound. In a matrix, +inf does the same for
        ' its element, and xx_up keeps 0 there.
        If x_up = "inf" Then
            For j = 0 To take_Num
                isInt1(j) = True
            Next
        Else
            i = GetMathIndex(x_up)
            If i = -1 Then
                Try
                    x_0 = CType(x_up, Double)
                Catch ex As Exception
                    DispContant("第5个参数有误", False) : Exit Sub
                End Try
                For j = 0 To take_Num
                    xx_up(j) = x_0
                Next
            Else
                x_ = Math1(i)
                If x_.K1.Length <> take_Num + 1 Then
                    DispContant("第5个参数元素个数与第3个参数不对应", False) : Exit Sub
                End If
                c_int = 0
                For r = 0 To x_.m - 1
                    For j = 0 To x_.K1.Length \ x_.m - 1
                        If Double.IsPositiveInfinity(x_.K1(r, j)) Then
                            isInt1(c_int) = True
                        ElseIf Double.IsNegativeInfinity(x_.K1(r, j)) Then
                            DispContant("第5个参数里有负无穷大数据", False) : Exit Sub
                        Else
                            xx_up(c_int) = x_.K1(r, j)
                        End If
                        c_int += 1
                    Next
                Next
            End If
        End If
        ' Only variables with a finite upper bound are checked against their lower bound.
        For i = 0 To take_Num
            If Not isInt1(i) Then
                If xx_down(i) > xx_up(i) Then DispContant("第4、5个参数里数据矛盾", False) : Exit Sub
            End If
        Next

        '赋一个值
        For j = 0 To take_Num
            ' Substituting x = x' + lower turns each lower bound into 0. The right-hand sides lose
            ' lower·coefficient, finite upper bounds shrink by lower, and exp gains lower·f_x.
            ' With x ≥ 2, the row 3*x ≤ 10 becomes 3*x' ≤ 4.
            If xx_down(j) <> 0 Then
                For r = 0 To lim_num
                    x_Free(r) -= xx_down(j) * cx(r, j)
                Next
                If Not isInt1(j) Then xx_up(j) -= xx_down(j)
                exp += xx_down(j) * f_x(j)
            End If
            ' Values within 1e-10 of zero are set to zero, so an upper bound equal to its lower
            ' bound adds no bound row below.
            If Abs(xx_up(j)) < 0.0000000001 Then
                xx_up(j) = 0
            End If
        Next
        If IsIntType <> 0 Then
            ReDim isInt0(t)
            '至少整数值
            i = GetMathIndex(x_int)
            ' A scalar sixth argument applies to every variable, and text that does not convert
            ' counts as 1. A flag is set only where the value is 1.
            If i = -1 Then
                Try
                    x_0 = CType(x_int, Integer)
                Catch ex As Exception
                    x_0 = 1
                End Try
                For j = 0 To take_Num
                    isInt0(j) = (1 = x_0)
                Next
            Else
                x_ = Math1(i)
                If x_.K1.Length <> take_Num + 1 Then
                    DispContant("第6个参数与第3个参数不对应", False)
                    Exit Sub
                End If
                c_int = 0
                For r = 0 To x_.m - 1
                    For j = 0 To x_.K1.Length \ x_.m - 1
                        isInt0(c_int) = (1 = CInt(x_.K1(r, j)))
                        c_int += 1
                    Next
                Next
            End If

            ' f_min becomes the starting min passed to the integer solver: "-inf" gives negative
            ' infinity and unreadable text gives -2E+200.
            f_min = getSymMatrix(f_min)
            If f_min = "-inf" Then
                x_0 = Double.NegativeInfinity
            Else
                Try
                    x_0 = CType(f_min, Double)
                Catch ex As Exception
                    x_0 = -2.0E+200
                End Try
            End If
        End If

        '约束条件中加的矩阵个数
        c_int = 0
        ' Each variable whose shifted upper bound is finite and nonzero gets its own row x_j + s =
        ' upper and its own slack column, so the flag and bound arrays grow by that count.
        For j = 0 To take_Num
            If Not isInt1(j) And xx_up(j) <> 0 Then c_int += 1
        Next

        If c_int <> 0 Then
            t = t + c_int
            ReDim Preserve isInt1(t)
            ReDim Preserve xx_up(t)
            ReDim Preserve isInt0(t)
        End If
        '新的A矩阵，及b,c矩阵
        Dim xA(lim_num + c_int, t) As Double
        Dim xc(t), c0(t) As Double
        Dim xb(lim_num + c_int) As Double
        ' pos_index(i) is the slack column given coefficient 1 in row i.
        Dim pos_index(lim_num + c_int) As Integer
        '化为整数的 
        If IsIntType = 2 Then
            For i = 0 To lim_num
                If x_Free(i) < 0 Then
                    x_Free(i) = -x_Free(i)
                    For j = 0 To take_Num
                        cx(i, j) = -cx(i, j)
                    Next
                End If
            Next
            c_int = 0
            For j = 0 To take_Num
                For i = 0 To lim_num
                    If cx(i, j) < 0 Then
                        c_int += 1
                        Exit For
                    End If
                Next
            Next
        Else
            ' Each constraint row copies its coefficients and adds its own slack column, with
            ' coefficient 1 and right-hand side x_Free.
            r = take_Num
            For i = 0 To lim_num
                For j = 0 To take_Num
                    xA(i, j) = cx(i, j)
                Next
                r += 1
                ' Only inequality slacks are flagged. An equality row's slack keeps a cleared flag
                ' and a zero entry in xx_up, the same state as a variable whose shifted bound is
                ' zero.
                If Not lim_equal(i) Then isInt1(r) = True
                xA(i, r) = 1
                pos_index(i) = r
                xb(i) = x_Free(i)
            Next

            ' Bound rows follow the constraint rows. Once a variable has its row, its flag is set,
            ' because the row now carries the bound instead of xx_up.
            i = lim_num
            For j = 0 To take_Num
                If Not isInt1(j) And xx_up(j) <> 0 Then
                    i += 1
                    r += 1
                    xA(i, r) = 1
                    xA(i, j) = 1
                    pos_index(i) = r
                    xb(i) = xx_up(j)
                    isInt1(j) = True
                    isInt1(r) = True
                End If
            Next
            ' Only variable columns get objective costs; slack columns stay at 0.
            For j = 0 To take_Num
                xc(j) = f_x(j)
            Next
        End If

        If IsIntType = 1 Then
            min = x_0
            ' The last two arguments are the highest row index and the highest column index.
            i = Run_Function.LinProgRegInt(xc, xA, xb, c0, isInt0, isInt1, xx_up, pos_index, min, xb.Length - 1, xc.Length - 1)
        ElseIf IsIntType = 0 Then
            i = Run_Function.LinProgReg(xc, xA, xb, c0, isInt1, xx_up, pos_index, min, xb.Length - 1, xc.Length - 1)
        End If
        ' A return of -1 means there is no feasible point and 1 means the objective is unbounded;
        ' any other value goes on to print the result.
        If i = -1 Then
            DispContant("此规划无解", False) : Exit Sub
        ElseIf i = 1 Then
            DispContant("此规划无界,即在此限制条件下的最大值为无穷大", False) : Exit Sub
        End If
        ' Adding exp restores the objective's constant and the part removed by the lower-bound
        ' shift.
        min += exp
        ShowMatrix(min, 0)

        ' With a second output name, the solution is written as a single row, with each lower
        ' bound added back to undo the shift.
        If Names.Length > 1 Then
            i = MathIndex(Names(1))
            ReDim Math1(i).K1(0, take_Num)
            For j = 0 To take_Num
                Math1(i).K1(0, j) = c0(j) + xx_down(j)
            Next
            Math1(i).m = 1
            显示矩阵(Math1(i).K1, 1, i)
        End If

    End Sub
    ''' <summary>
    ''' Requires Q to be a stored square matrix and c, if given, to have one element per row of Q; a
    ''' missing c means zeros. Both go to LineProg01_UDP with a seed, and the returned value and the
    ''' filled xx are then shown.
    ''' </summary>
    Private Sub LinProg01_UQP(ByVal Q As String, ByVal c As String, ByVal seed As String)
        Dim i, J As Integer
        Dim f As Double
        Dim M1, CM As Matrix
        Dim cc() As Double
        i = GetMathIndex(Q)
        If i = -1 Then DispContant("第1个参数有误", False) : Exit Sub
        M1 = Math1(i)
        If M1.K1.Length <> M1.m ^ 2 Then DispContant("第1个参数必须为方阵", False) : Exit Sub

        ReDim cc(0)
        If c <> "" Then
            i = GetMathIndex(c)
            If i = -1 Then DispContant("第2个参数有误", False) : Exit Sub
            CM = Math1(i)
            If CM.K1.Length <> M1.m Then DispContant("第2个参数维度不正确", False) : Exit Sub
            cc = CopyArry2DTo1D(CM.K1)
        Else
            ReDim cc(M1.m - 1)
        End If
        seed = getSymMatrix(seed)
        ' An empty seed uses a fixed default. Text that Integer.TryParse rejects leaves J at 0,
        ' and a negative seed is made positive.
        If seed = "" Then
            J = 20200420
        Else
            Integer.TryParse(seed, J)
            If J < 0 Then J = -J
        End If

        ' xx gets one element per entry of cc so the solver can fill one value per variable.
        Dim xx() As Double = New Double(0) {}
        ReDim xx(cc.Length - 1)
        f = LineProg01_UDP(M1.K1, cc, xx, J)
        ShowMatrix(f, 0)
        ShowMatrix(xx, 1)
    End Sub
    ''' <summary>
    ''' Checks Q (square), A (columns matching Q's size), an optional b with one value per row of A
    ''' and optional per-row flags in equ. It then calls LineProg01_DP and shows the value and
    ''' solution only when that call returns True.
    ''' </summary>
    Private Sub LinProg01_DP(ByVal Q As String, ByVal A As String, ByVal b As String, ByVal equ As String, ByVal seed As String)
        ' fun_getM returns Nothing instead of an index of -1, so each argument needs just one null
        ' check.
        Dim fun_getM As Func(Of String, Matrix) = Function(zz As String) As Matrix
                                                      Dim i As Integer = GetMathIndex(zz)
                                                      If i = -1 Then
                                                          Return Nothing
                                                      Else
                                                          Return Math1(i)
                                                      End If
                                                  End Function
        Dim QM As Matrix = fun_getM(Q)
        If QM Is Nothing Then
            DispContant("第1个变量有误", False) : Exit Sub
        End If
        If QM.K1.Length <> QM.m ^ 2 Then
            DispContant("第1个变量必须为方阵", False) : Exit Sub
        End If
        Dim AM As Matrix = fun_getM(A)
        If AM Is Nothing Then
            DispContant("第2个变量有误", False) : Exit Sub
        End If
        ' K1.Length counts all elements, so AM.m * QM.m means A has as many columns as Q has rows.
        If AM.K1.Length <> AM.m * QM.m Then
            DispContant("第2个变量列数与第1个变量行数不一致", False) : Exit Sub
        End If
        Dim cc() As Double = New Double(0) {}
        ' Without b, cc is all zeros, and without equ, bb is all False, each with one entry per
        ' row of A.
        If b = "" Then
            ReDim cc(AM.m - 1)
        Else
            Dim cM As Matrix = fun_getM(b)
            If cM Is Nothing Then
                DispContant("第3个变量有误", False) : Exit Sub
            End If
            If cM.K1.Length <> AM.m Then
                DispContant("第3个变量元素个数和第2个变量行数不一致", False) : Exit Sub
            End If
            cc = CopyArry2DTo1D(cM.K1)
        End If
        Dim bb() As Boolean = New Boolean(0) {}
        If equ = "" Then
            ReDim bb(AM.m - 1)
        Else
            Dim eM As Matrix = fun_getM(equ)
            If eM Is Nothing Then
                DispContant("第4个变量有误", False) : Exit Sub
            End If
            If eM.K1.Length <> AM.m Then
                DispContant("第4个变量元素个数和第2个变量行数不一致", False) : Exit Sub
            End If
            Dim e() As Double = New Double(0) {}
            e = CopyArry2DTo1D(eM.K1)
            ReDim bb(AM.m - 1)
            For j As Integer = 0 To AM.m - 1
                ' Any element that rounds to a nonzero integer sets that row's flag.
                bb(j) = (CInt(e(j)) <> 0)
            Next
        End If
        Dim f As Double, j_seed As Integer = 20200420
        ' A seed that does not parse leaves j_seed at 0, because Integer.TryParse sets its result
        ' to 0 on failure.
        If seed <> "" Then
            seed = getSymMatrix(seed)
            Integer.TryParse(seed, j_seed)
        End If
        Dim xx(0, 0) As Double
        If LineProg01_DP(QM.K1, AM.K1, cc, bb, xx, f, j_seed) Then
            ShowMatrix(f, 0)
            ShowMatrix(xx, 1)
        Else
            DispContant("求解失败", False)
        End If
    End Sub
    ''' <summary>
    ''' Acts as the MatchEvaluator for r1, putting the #j token first and the sign on the
    ''' coefficient. -#0*3 and -3*#0 both become #0*-3, 3*#0 becomes #0*3, and a product already
    ''' starting with # is returned unchanged.
    ''' </summary>
    Private Function LinProgCall(ByVal temp As Match) As String
        Dim t As String = temp.Value
        Dim a As Integer
        If t.StartsWith("-#") Then
            a = t.IndexOf("*")
            ' Mid(t, 2, a) keeps the #j token and the star, and the minus moves in front of the
            ' coefficient.
            Return Mid(t, 2, a) & "-" & Mid(t, a + 2, t.Length - a - 1)
        End If
        If t.StartsWith("#") Then
            Return t
        End If
        a = t.IndexOf("*")
        Return Mid(t, a + 2, t.Length - a - 1) & "*" & Mid(t, 1, a)
    End Function
    ''' <summary>
    ''' Passes a stored square matrix to Run_Function.LinProgAssign. The matrix it fills in arr is
    ''' shown as the first result, and the returned number as the second when a second output name
    ''' is given.
    ''' </summary>
    Private Sub LinProgAssign(ByVal c As String)
        Dim key_value As Double, i As Integer
        i = GetMathIndex(c)
        If i = -1 Then DispContant("参数必须为矩阵变量", False) : Exit Sub
        ' A square matrix is recognised by K1.Length equal to m squared.
        If Math1(i).K1.Length <> Math1(i).m ^ 2 Then
            DispContant("接收的参数必须为方阵", False) : Exit Sub
        End If
        Dim arr(0, 0) As Double
        key_value = Run_Function.LinProgAssign(Math1(i).K1, arr)
        ShowMatrix(arr, 0)

        If Names.Length > 1 Then ShowMatrix(key_value, 1)
    End Sub
End Class
