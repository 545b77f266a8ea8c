' Numerical and symbolic commands of the form: building ±1 matrices, flagging prime and composite
' entries, substituting values or expressions into stored function text, root finding from
' template files, eigen decomposition, element-wise math functions and conversion between matrix
' text and matrix variables. Symbolic work is done on text: an expression fetched from SymValue_
' is rewritten with whole-word regex substitutions, wrapped into a generated VB function Main or a
' template file, and run with RunCode, whose string output is parsed back into numbers. Long
' generated expressions are broken by SafeCut into lines of at most 80 characters. Results are
' stored in the workspace tables Math1 and SymValue_, looked up by name, and shown through
' ShowMatrix, 显示矩阵, DispSyms or DispError. Input problems detected here are reported through
' DispContant and the command stops.
Imports TalteVio
Imports MathSwordDraw.CtrlPara

Imports System.Text.RegularExpressions
Imports System.Text

Partial Public Class FormNumber
    Inherits Form

    ''' <summary>
    ''' Fills k, which must already be at least n×n, with a ±1 matrix of order n. Orders 1, 12 and
    ''' 20 are written directly; any other n is halved and the half-size matrix tiled, so n must
    ''' reduce by halving to one of these, e.g. 8→4→2→1, 24→12 or 40→20.
    ''' </summary>
    Private Sub Hadamard_Call(ByVal n As Integer, ByRef k(,) As Double)
        Dim i, j As Integer
        If n = 1 Then
            k(0, 0) = 1
            Return
        End If
        ' Order 12: row 0 and column 0 are all 1 and entries (i,i) for i ≥ 1 are -1. In the 11×11
        ' block, each offset d gets one sign below the diagonal and the opposite sign at the
        ' mirrored place above it; the loops cover offsets 1 to 8.
        If n = 12 Then
            For i = 0 To 11
                k(i, 0) = 1
                k(0, i) = 1
            Next i
            For i = 1 To 11
                k(i, i) = -1
            Next i
            For i = 2 To 11
                k(i, i - 1) = -1
                k(i - 1, i) = 1
            Next i
            For i = 3 To 11
                k(i, i - 2) = 1
                k(i - 2, i) = -1
            Next i
            For i = 4 To 11
                k(i, i - 3) = -1
                k(i - 3, i) = 1
            Next i
            For i = 5 To 11
                k(i, i - 4) = -1
                k(i - 4, i) = 1
            Next i
            For i = 6 To 11
                k(i, i - 5) = -1
                k(i - 5, i) = 1
            Next i
            For i = 7 To 11
                k(i, i - 6) = 1
                k(i - 6, i) = -1
            Next i
            For i = 8 To 11
                k(i, i - 7) = 1
                k(i - 7, i) = -1
            Next i
            For i = 9 To 11
                k(i, i - 8) = 1
                k(i - 8, i) = -1
            Next i

            ' Offsets 9 and 10 have too few cells for a loop: (10,1) and (11,2) take -1 and (11,1)
            ' takes 1, each mirrored with the opposite sign.
            k(10, 1) = -1
            k(1, 10) = 1
            k(11, 1) = 1
            k(1, 11) = -1
            k(11, 2) = -1
            k(2, 11) = 1
            Return
        End If

        ' Order 20: row 0 and column 0 are all 1. In the remaining 19×19 block every cell with the
        ' same index sum i+j gets the same sign, so each loop fills one anti-diagonal; sums 2 and
        ' 3 are set here and sums 4 to 19 follow, going down-left from row 1.
        If n = 20 Then
            For i = 0 To 19
                k(i, 0) = 1
                k(0, i) = 1
            Next i
            k(1, 1) = -1
            k(1, 2) = -1
            k(2, 1) = -1

            For i = 3 To 1 Step -1
                k(i, 4 - i) = 1
            Next i

            For i = 4 To 1 Step -1
                k(i, 5 - i) = 1
            Next i

            For i = 5 To 1 Step -1
                k(i, 6 - i) = -1
            Next i

            For i = 6 To 1 Step -1
                k(i, 7 - i) = -1
            Next i

            For i = 7 To 1 Step -1
                k(i, 8 - i) = -1
            Next i

            For i = 8 To 1 Step -1
                k(i, 9 - i) = -1
            Next i

            For i = 9 To 1 Step -1
                k(i, 10 - i) = 1
            Next i

            For i = 10 To 1 Step -1
                k(i, 11 - i) = -1
            Next i

            For i = 11 To 1 Step -1
                k(i, 12 - i) = 1
            Next i

            For i = 12 To 1 Step -1
                k(i, 13 - i) = -1
            Next i

            For i = 13 To 1 Step -1
                k(i, 14 - i) = 1
            Next i

            For i = 14 To 1 Step -1
                k(i, 15 - i) = 1
            Next i

            For i = 15 To 1 Step -1
                k(i, 16 - i) = 1
            Next i

            For i = 16 To 1 Step -1
                k(i, 17 - i) = 1
            Next i

            For i = 17 To 1 Step -1
                k(i, 18 - i) = -1
            Next i

            For i = 18 To 1 Step -1
                k(i, 19 - i) = -1
            Next i
            ' Sums 20 to 36 lie past the main anti-diagonal, so columns start at sum-19 to keep
            ' the row index within 19.
            For i = 1 To 19
                k(20 - i, i) = 1
            Next i

            For i = 2 To 19
                k(21 - i, i) = -1
            Next i

            For i = 3 To 19
                k(22 - i, i) = -1
            Next i

            For i = 4 To 19
                k(23 - i, i) = 1
            Next i

            For i = 5 To 19
                k(24 - i, i) = 1
            Next i

            For i = 6 To 19
                k(25 - i, i) = -1
            Next i

            For i = 7 To 19
                k(26 - i, i) = -1
            Next i

            For i = 8 To 19
                k(27 - i, i) = -1
            Next i

            For i = 9 To 19
                k(28 - i, i) = -1
            Next i

            For i = 10 To 19
                k(29 - i, i) = 1
            Next i

            For i = 11 To 19
                k(30 - i, i) = -1
            Next i

            For i = 12 To 19
                k(31 - i, i) = 1
            Next i

            For i = 13 To 19
                k(32 - i, i) = -1
            Next i

            For i = 14 To 19
                k(33 - i, i) = 1
            Next i

            For i = 15 To 19
                k(34 - i, i) = 1
            Next i

            For i = 16 To 19
                k(35 - i, i) = 1
            Next i

            For i = 17 To 19
                k(36 - i, i) = 1
            Next i

            ' Sums 37 and 38 cover only the last three cells.
            k(18, 19) = -1
            k(19, 18) = -1
            k(19, 19) = -1
            Return

        End If

        ' Doubling step: build the half-order matrix H0 and place it as [[H0, H0], [H0, -H0]]. For
        ' n = 4: n0 = 2, n2 = 1, k0 is the 2×2 built from order 1, and k(3,3) = -k0(1,1).
        Dim n0 As Integer = CInt((n / 2))
        Dim n2 As Integer = n0 - 1
        Dim k0(n2, n2) As Double
        Hadamard_Call(n0, k0)
        For i = 0 To n2
            For j = 0 To n2
                k(i, j) = k0(i, j)
                k(i + n2 + 1, j) = k0(i, j)
                k(i, j + n2 + 1) = k0(i, j)
                k(i + n2 + 1, j + n2 + 1) = -k0(i, j)
            Next j
        Next i
    End Sub

    ''' <summary>
    ''' Returns a same-shaped array with one code per element: -1 when the value is not within 0.01
    ''' of an integer, is below 2 or cannot be converted; 0 when it is prime, including 2; otherwise
    ''' its smallest prime factor, found by trial division with odd candidates up to the rounded
    ''' square root. For example, 15 gives 3, 25 gives 5 and 7 gives 0.
    ''' </summary>
    Private Function IsPrimeNumber(ByVal A0 As Double(,)) As Double(,)
        Dim i, j, k, n1, n2, i1 As Integer
        Dim p As Long
        Dim x As Integer
        Dim Temp(0) As Boolean
        n1 = A0.GetLength(0)
        ' The column count is the total length divided by the row count; both values are then
        ' turned into upper indices.
        n2 = A0.Length \ n1 - 1
        n1 = n1 - 1
        Dim B1(n1, n2) As Double
        For i = 0 To n1
            For j = 0 To n2
                Try
                    p = CLng(A0(i, j))
                    If Math.Abs(p - A0(i, j)) < 0.01 Then
                        ' 小于2的数既不是素数又不是合数
                        If p < 2 Then
                            B1(i, j) = -1
                            Continue For
                        End If

                        ' 2是最小的素数
                        If p = 2 Then
                            Continue For
                        End If

                        '排除偶数。大于2的偶数都是合数
                        If p Mod 2 = 0 Then
                            B1(i, j) = 2
                            Continue For
                        End If

                        ' CInt rounds to nearest, so the bound can be one above the floor of the
                        ' root; 3 and 5 give x = 2 and are left as prime.
                        x = CInt(Math.Sqrt(p))
                        If x < 3 Then
                            Continue For
                        Else
                            ReDim Temp(x)
                        End If
                        i1 = 1
                        k = 3
                        ' Sieve over the candidates: mark 3 to x as possible, then strike even
                        ' ones, so only odd numbers are tried.
                        For i1 = 3 To x
                            Temp(i1) = True
                        Next i1
                        For i1 = 4 To x Step 2
                            Temp(i1) = False
                        Next i1
                        ' The labels form a loop. Stage_5 tests k against x, Stage_4 tries k
                        ' unless the sieve struck it, and Stage3 moves to the next odd k. A
                        ' divisor ends the element with that k, and running past x leaves the
                        ' entry 0, meaning prime.
                        GoTo Stage_5
Stage3:
                        k = k + 2
                        If k > x Then
                            Continue For
                        End If
Stage_4:
                        If Temp(k) = False Then GoTo Stage3
                        If p Mod k = 0 Then
                            B1(i, j) = k
                            Continue For
                        End If
                        ' Strike the multiples of a failed candidate so they are skipped later;
                        ' after 3 fails, 9 and 15 are never tried.
                        For i1 = k + k To x Step k
                            Temp(i1) = False
                        Next i1
                        k = k + 2
Stage_5:
                        If k <= x Then GoTo Stage_4
                    Else
                        B1(i, j) = -1
                    End If
                Catch ex As Exception
                    B1(i, j) = -1
                End Try

            Next j
        Next i
        Return B1
    End Function

    ''' <summary>
    ''' The first half of a lists symbol names and the second half their values, e.g. "x,y,1,2" or
    ''' "x,y,A,2" where A names a matrix. The function is evaluated once per element. Scalars give
    ''' one result; when any value is a matrix, all matrices must share its row count and size, and
    ''' scalars are repeated to fill it. The results are shown as Name_.
    ''' </summary>
    Private Sub SymReplaceValue(ByVal f As String, ByVal a As String, ByVal Name_ As String)  'symvalue 函数名,各符号值,结果矩阵变量
        Dim varray() As String = a.Split(",")
        If varray.Length Mod 2 = 1 Then '=1表示有错
            DispContant("symvalue参数个数有问题", False)
            Exit Sub
        End If
        Dim index1 As Integer = GetSymIndex(f)
        If index1 > -1 Then f = SymValue_(index1).ArryValue.Item(0) '函数名参数代表着函数本身
        Dim i, j, k, m_, n_, total As Integer
        Dim temp(0, 0) As Double
        Dim m As Integer = varray.Length \ 2
        Dim n As Integer = 0
        Dim tempdata(0, 0) As Double
        ' Reject repeated symbol names by comparing each name in the first half with every name
        ' before it.
        For index1 = m - 1 To 1 Step -1
            i = index1 - 1
            While i >= 0
                If varray(index1) = varray(i) Then
                    DispContant("重复替换的符号变量:" & varray(index1), False)
                    Exit Sub
                End If
                i = i - 1
            End While
        Next index1

        ' Scan the values for the first one that names a matrix. j keeps its index, or -1 when
        ' there is none, and m is then reset to the first value.
        Do While m < varray.Length '找到第1个矩阵
            j = GetMathIndex(varray(m))
            If j <> -1 Then Exit Do
            m = m + 1
        Loop

        m = varray.Length \ 2
        If j = -1 Then '没有发生矩阵的替换，即所有符号变量的值都是向量。
            ReDim tempdata(m - 1, 0)
            ' Each text value is converted to Double on assignment; a non-number throws, and the
            ' command stops with a message naming that value.
            Try
                Do While m < varray.Length
                    tempdata(n, 0) = varray(m)
                    n = n + 1
                    m = m + 1
                Loop
            Catch e As Exception
                DispContant("symvalue参数有问题:" & varray(m), False)
                Exit Sub
            End Try
            ' k is the last loop index of the generated code (a single pass) and n_ is the result
            ' column count.
            k = 0
            n_ = 1
        Else
            ' The first matrix fixes the shape every other value must match; its element count is
            ' the number of evaluations.
            Math1(j).GetK(temp)
            total = temp.Length '单个子阵元素个数。所有子阵维数相同。
            m_ = Math1(j).m ' 行数
            n_ = total \ m_ '列数
            ReDim tempdata(m - 1, total - 1)
            Do While m < varray.Length
                j = GetMathIndex(varray(m))
                If j = -1 Then
                    Try
                        tempdata(n, 0) = varray(m)
                    Catch e As Exception
                        DispContant("symvalue参数有问题:" & varray(m), False)
                        Exit Sub
                    End Try
                    ' A scalar is broadcast by copying its value into every element slot of its
                    ' row.
                    k = 1
                    While k < total
                        tempdata(n, k) = tempdata(n, 0)
                        k = k + 1
                    End While
                Else
                    If Math1(j).m <> m_ Then
                        DispContant("矩阵参数的维数不对应:" & varray(m), False)
                        Exit Sub
                    Else
                        Math1(j).GetK(temp)
                        If temp.Length <> total Then
                            DispContant("矩阵参数的维数不对应:" & varray(m), False)
                            Exit Sub
                        Else
                            ' Flatten the matrix row by row into this symbol's row of tempdata, so
                            ' element k of every symbol refers to the same matrix position.
                            k = 0
                            For j = 0 To m_ - 1
                                For i = 0 To n_ - 1
                                    tempdata(n, k) = temp(j, i)
                                    k = k + 1
                                Next
                            Next
                        End If
                    End If
                End If
                m = m + 1
                n = n + 1
            Loop
            k = total - 1
        End If
        m_ = n - 1
        n = varray.Length \ 2 - 1
        ' The generated source declares one array per symbol holding its values, then loops over
        ' sk1, evaluating the rewritten expression and collecting the results in a string.
        Dim str As String = "Function Main()As String"
        For m = 0 To n
            str = str & vbCrLf & "Dim " & varray(m) & "()As Double={"
            i = 0
            For j = 0 To k
                str = str & tempdata(m, j).ToString & ","
                i = i + 1
                ' Insert a line continuation after every 26 values, except after the last one, to
                ' keep generated lines short.
                If i > 25 AndAlso j < k Then
                    i = 0
                    str = str & " _" & vbCrLf
                End If
            Next j
            ' The extra 0 absorbs the trailing comma; the loop never reads it.
            str = str & "0}" & vbCrLf '结尾多个0无害的
            ' Each whole-word occurrence of the symbol becomes an indexed access, e.g. x+y becomes
            ' x(sk1)+y(sk1); the \b anchors leave names inside longer identifiers untouched.
            f = RegReplace(f, "\b" & varray(m) & "\b", varray(m) & "(sk1)")
        Next m
        varray(0) = f
        m = f.Length
        f = "" '函数名变量常有很长
        ' Splits the expression into pieces of at most 80 characters, cut between tokens and
        ' joined with line continuations.
        Do While m > 80
            Dim cut As Integer = SafeCut(varray(0))
            ' When the remaining text has no safe break, it stays on one line.
            If cut = 0 Then Exit Do
            m = m - cut
            f = f & Mid(varray(0), 1, cut) & " _" & vbCrLf
            varray(0) = Mid(varray(0), cut + 1, m)
        Loop
        f = f & varray(0)
        str = str & "dim sk1 as integer"
        str = str & vbCrLf & "dim sk2 as string"
        str = str & vbCrLf & "dim sk3 as double"
        str = str & vbCrLf & "For sk1=0 To " & k.ToString
        str = str & vbCrLf & "sk3=" & f
        str = str & vbCrLf & "sk2+=sk3.Tostring+"",""" '返回的结果用","隔开
        str = str & vbCrLf & "Next"
        str = str & vbCrLf & "return sk2"
        str = str & vbCrLf & "end Function"
        ' For "x,y,1,2" with f = x+y, the generated loop runs once and returns "3,"; the trailing
        ' comma is removed below.
        f = RunCode(str, False)
        If f <> "" Then
            f = Mid(f, 1, f.Length - 1)
            varray = f.Split(",")
            ' Rows are the result count divided by n_. A 2×3 matrix input gives 6 values and a 2×3
            ' result; scalars give a single column.
            m = varray.Length \ n_ - 1
            n_ = n_ - 1
            n = 0
            ReDim temp(m, n_) '工作空间的变量,利用它作为返回运行结果的二维数组
            For i = 0 To m
                For j = 0 To n_
                    temp(i, j) = CDbl(varray(n))
                    n = n + 1
                Next j
            Next i
            ShowMatrix(temp, Name_) '存储或显示
        End If
    End Sub
    ''' <summary>
    ''' Replaces symbols in the function text with the expressions in the second half of a, e.g.
    ''' "x,y,2,t" maps x to 2 and y to t. Replacements run in order, so text inserted by one pair
    ''' can be rewritten by a later pair. The text is then evaluated as a Double; if that produces
    ''' output, the number is stored, otherwise the substituted text is. Either is appended to
    ''' symbol name_.
    ''' </summary>
    Private Sub SymReplaceSym(ByVal f As String, ByVal a As String, ByVal name_ As String)  '函数名,各个符号变量,结果符号变量
        Dim index1 As Integer = GetSymIndex(f)
        If index1 > -1 Then f = SymValue_(index1).ArryValue.Item(0) '函数名参数代表着函数本身
        Dim f1 As String = f
        Dim i As Integer
        Dim varray() As String = a.Split(",")
        Dim m As Integer = varray.Length
        If m Mod 2 = 0 Then
            m = m \ 2
            For i = 0 To m - 1
                f = RegReplace(f, "\b" & varray(i) & "\b", varray(i + m))
            Next i
            ' f1 keeps the substituted text without line continuations, as the fallback result.
            f1 = f
            i = f.Length
            varray(0) = f
            f = ""
            Do While i > 80
                Dim cut As Integer = SafeCut(varray(0))
                If cut = 0 Then Exit Do
                f = f & Mid(varray(0), 1, cut) & " _" & vbCrLf
                i = i - cut
                varray(0) = Mid(varray(0), cut + 1, i)
            Loop
            f = f & varray(0)
            varray(0) = "Function Main() As string"
            varray(0) = varray(0) & vbCrLf & "Dim temp As Double=" & f
            varray(0) = varray(0) & vbCrLf & "Return temp.ToString" & vbCrLf & "End Function"
            varray(0) = RunCode(varray(0), False)
            If varray(0) <> "" Then
                f = varray(0)
            Else
                f = f1
            End If
            index1 = SymIndex(name_)
            SymValue_(index1).ArryValue.Add(f)
            DispSyms(index1)
        Else
            DispContant("参数个数不符合要求", False)
        End If
    End Sub

    ''' <summary>
    ''' Returns the largest length up to 80 after which s can be broken without splitting a token,
    ''' or 0 if there is none.
    ''' </summary>
    Private Function SafeCut(ByVal s As String) As Integer
        Dim p As Integer
        ' Starting at no more than length-1 leaves at least one character after the cut; strings
        ' shorter than 2 return 0.
        For p = Math.Min(80, s.Length - 1) To 1 Step -1
            Dim a As Char = s(p - 1)
            Dim b As Char = s(p)
            If (Char.IsLetterOrDigit(a) OrElse a = "_"c OrElse a = "."c) AndAlso (Char.IsLetterOrDigit(b) OrElse b = "_"c OrElse b = "."c) Then Continue For
            ' Keeps two-character operators such as <=, >= and <> together.
            If "<>=".IndexOf(a) <> -1 AndAlso "<>=".IndexOf(b) <> -1 Then Continue For
            ' This rule and the next keep exponents intact: in 1.5e-3, neither e|- nor -|3 is a
            ' break point.
            If (a = "e"c OrElse a = "E"c) AndAlso (b = "+"c OrElse b = "-"c) Then Continue For
            If p > 1 AndAlso (a = "+"c OrElse a = "-"c) AndAlso (s(p - 2) = "e"c OrElse s(p - 2) = "E"c) Then Continue For
            Return p
        Next p
        Return 0
    End Function

    ''' <summary>
    ''' Runs the Aitken template only when f names a stored symbol. A non-empty result is shown
    ''' through DispError; any other outcome ends with a generic error message.
    ''' </summary>
    Private Sub Aitken(ByVal f As String, ByVal x As String, ByVal x0 As String, ByVal ero As String, ByVal n As String, ByVal retname As String)
        Dim index1 As Integer = GetSymIndex(f)
        If index1 <> -1 Then
            f = SymValue_(index1).ArryValue.Item(0)
            f = Aitken_Call(f, x, x0, ero, n)
            If f <> "" Then
                DispError(f)
                Exit Sub
            End If
        End If
        DispContant("函数执行出错。请查看参数是否设置错误" & vbCrLf, False)
    End Sub

    ''' <summary>
    ''' Parses solver output, splitting on commas or, when there is no comma, on spaces. All values
    ''' but the last are written as a one-row matrix to Names(0), and the last, the error value,
    ''' goes to Names(1) when a second name exists. For example, "1.5,2.0,1E-8" gives roots [1.5,
    ''' 2.0] and error 1E-8.
    ''' </summary>
    Private Sub DispError(ByVal f As String)
        Dim varray(0) As String
        Dim matrix_ As Matrix
        Dim index1, i, n As Integer
        If f.IndexOf(",") <> -1 Then
            varray = f.Split(",")
        Else
            varray = f.Split(" ")
        End If
        n = varray.Length - 1 '最后一个是错误值
        '每一个Root函数，Root自身变量必须放在第1个位置
        index1 = MathIndex(Names(0))
        matrix_ = Math1(index1)
        matrix_.m = 1
        ReDim matrix_.K1(0, n - 1)
        For i = 0 To n - 1
            matrix_.K1(0, i) = CDbl(varray(i))
        Next i
        显示矩阵(matrix_.K1, 1, index1)
        If Names.Length > 1 Then '包括错误值
            index1 = MathIndex(Names(1))
            matrix_ = Math1(index1)
            matrix_.m = 1
            Try
                matrix_.K1(0, 0) = CDbl(varray(n))
            Catch ex As Exception
                ' An error value that cannot be parsed is stored as 1.0E+300, so the slot still
                ' holds a number.
                matrix_.K1(0, 0) = 1.0E+300
            End Try
            显示矩阵(matrix_.K1, 1, index1)
        End If
    End Sub
    ''' <summary>
    ''' Fills the SolveRootAitken.sym template from the application directory and runs it. Returns
    ''' the run's output, or an empty string when the file is missing. f1 is f plus x, so its fixed
    ''' points are exactly the points where f = 0.
    ''' </summary>
    Public Function Aitken_Call(ByVal f As String, ByVal x As String, ByVal x0 As String, ByVal ero As String, ByVal n As String) As String
        Dim str As String
        Const apppath As String = "SolveRootAitken.sym"
        str = ApplicationDirectoryName & apppath
        If My.Computer.FileSystem.FileExists(str) Then
            x0 = getSymMatrix(x0)
            ero = getSymMatrix(ero)
            n = getSymMatrix(n)
            str = My.Computer.FileSystem.ReadAllText(str, System.Text.Encoding.Default)
            f = GetShortFunctionExpress(f)
            Dim f1 As String = f & "+" & x
            ' @f1 is replaced before @f, and @x0 before @x, because each shorter placeholder is a
            ' prefix of the longer one and would otherwise corrupt it.
            str = str.Replace("@f1", f1)
            str = str.Replace("@f", f)
            str = str.Replace("@x0", x0)
            str = str.Replace("@x", x)
            str = str.Replace("@n", n)
            str = str.Replace("@error", ero)
            Return RunCode(str, False)
        Else
            DispContant(apppath & "文件丢失", False)
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Unlike Aitken, function text that is not a stored symbol name is used as given. Returns True
    ''' after displaying a non-empty Newton result, and False when the solver returned nothing.
    ''' </summary>
    Private Function Root(ByVal f As String, ByVal x As String, ByVal x0 As String, ByVal erro As String, ByVal n As String, ByVal retname As String) As Boolean
        Dim index1 As Integer = GetSymIndex(f)
        If index1 <> -1 Then f = SymValue_(index1).ArryValue.Item(0)
        f = Root_Call(f, x, x0, erro, n)
        If f = "" Then
            Return False
        End If
        DispError(f)
        Return True
    End Function

    Private Function Root_Call(ByVal f As String, ByVal x As String, ByVal x0 As String, ByVal erro As String, ByVal n As String) As String
        Dim str As String
        Const apppath As String = "SolveRootNewton.sym"
        str = ApplicationDirectoryName & apppath
        If My.Computer.FileSystem.FileExists(str) Then
            x0 = getSymMatrix(x0)
            erro = getSymMatrix(erro)
            n = getSymMatrix(n)
            str = My.Computer.FileSystem.ReadAllText(str, System.Text.Encoding.Default)
            ' @x0 must be replaced before @x, because @x is its prefix.
            str = str.Replace("@x0", x0)
            str = str.Replace("@x", x)
            str = str.Replace("@n", n)
            str = str.Replace("@error", erro)
            f = GetShortFunctionExpress(f)
            str = str.Replace("@f", f)
            Return RunCode(str, False)
        Else
            DispContant(apppath & "文件丢失", False)
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Requires a square matrix: the row count squared must equal the element count, e.g. 3 rows
    ''' and 9 elements. matrixEig receives the order and the first element of each output buffer,
    ''' which are sized here beforehand. The three outputs go to result slots 0, 1 and 2.
    ''' </summary>
    Private Sub EigFun(ByVal s As String)
        Dim matrix1 As Matrix
        matrix1 = Nothing
        If GetMatrixFromVar(s, 1, matrix1) Then
            Dim i As Integer
            i = matrix1.K1.GetLength(0)
            If i * i <> matrix1.K1.Length Then
                DispContant("只有方阵才能求特征值", False)
                Exit Sub
            End If
            Dim c(0, 0) As Double
            Dim r(0, 0) As Double '特征向量
            Dim y(0, 0) As Double
            ReDim c(i - 1, 1)
            ReDim r(i - 1, i - 1) '特征向量
            ReDim y(i - 1, i - 1) '标准正交矩阵
            matrixEig(matrix1.K1(0, 0), i, c(0, 0), r(0, 0), y(0, 0))
            ShowMatrix(c, 0)
            ShowMatrix(r, 1)
            ShowMatrix(y, 2)
        End If
    End Sub

    ''' <summary>
    ''' Resolves every variable name into a Matrix, passing its 1-based position. If any one fails,
    ''' Nothing is returned instead of a partial array.
    ''' </summary>
    Private Function GetAllMatrixData(ByRef var() As String) As Matrix()
        Dim i As Integer
        Dim result() As Matrix
        ReDim result(var.Length - 1)
        For i = 0 To var.Length - 1
            If GetMatrixFromVar(var(i), i + 1, result(i)) = False Then
                Return Nothing
            End If
        Next
        GetAllMatrixData = result
    End Function

    ''' <summary>
    ''' Applies the function selected by ty to a single value, or element-wise to a matrix variable.
    ''' The words inf and -inf map to the infinities, numeric text is used directly, and anything
    ''' else is looked up as a matrix; results go to slot 0.
    ''' </summary>
    Private Sub MathCalculate(ByVal a As String, ByVal ty As APIFunType_E)
        Dim d As Double, r As Double
        If a = "inf" Then
            r = Double.PositiveInfinity
            apiFun_calcFun(r, 1, d, ty)
            ShowMatrix(d, 0)
        ElseIf a = "-inf" Then
            r = Double.NegativeInfinity
            apiFun_calcFun(r, 1, d, ty)
            ShowMatrix(d, 0)
        Else
            If Double.TryParse(a, d) Then
                apiFun_calcFun(d, 1, d, ty)
                ShowMatrix(d, 0)
            Else
                Dim matrix1 As Matrix
                matrix1 = Nothing
                If GetMatrixFromVar(a, 1, matrix1) Then
                    Dim b(0, 0) As Double
                    Dim i As Integer
                    ' The column count is the element count divided by the rows. b has the same
                    ' shape, and its length is the element count passed to the routine.
                    i = matrix1.K1.Length \ matrix1.m
                    ReDim b(matrix1.m - 1, i - 1)
                    apiFun_calcFun(matrix1.K1(0, 0), b.Length, b(0, 0), ty)
                    ShowMatrix(b, 0)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Parses matrix text into variable Name_. If f names a stored symbol, its first stored text is
    ''' parsed; otherwise f itself is.
    ''' </summary>
    Private Sub SymToMatrix(ByVal f As String, ByVal Name_ As String)
        Dim index1 As Integer = GetSymIndex(f)
        If index1 = -1 Then
            index1 = SymToMatrix_(f, Name_)
        Else
            index1 = SymToMatrix_(SymValue_(index1).ArryValue.Item(0), Name_)
        End If
        If index1 = -1 Then
            DispContant("参数有误", False)
            Exit Sub
        End If
        显示矩阵(Math1(index1).K1, Math1(index1).m, index1)
    End Sub

    ''' <summary>
    ''' Inverse of SymToMatrix_: a matrix variable is written as text, with entries separated by
    ''' spaces and rows by line breaks, and appended to symbol Names(0). Any other argument is
    ''' appended unchanged.
    ''' </summary>
    Private Sub SymFromMatrix(ByRef a As String)
        Dim index1, i, j As Integer
        index1 = GetMathIndex(a)
        If index1 = -1 Then
            index1 = SymIndex(Names(0))
            SymValue_(index1).ArryValue.Add(a)
        Else
            Dim t As StringBuilder = New StringBuilder("")
            With Math1(index1)
                Dim m_ As Integer = .m - 1
                Dim n_ As Integer = .K1.Length \ .m - 1
                t.Append(.K1(0, 0).ToString)
                For j = 1 To n_
                    t.Append(" ")
                    t.Append(.K1(0, j).ToString)
                Next
                For i = 1 To m_
                    t.Append(vbCrLf) '行结束
                    t.Append(.K1(i, 0).ToString)
                    For j = 1 To n_
                        t.Append(" ")
                        t.Append(.K1(i, j).ToString)
                    Next
                Next
            End With
            index1 = SymIndex(Names(0))
            SymValue_(index1).ArryValue.Add(t.ToString)
        End If
        DispSyms(index1)
    End Sub
    ''' <summary>
    ''' Parses text into matrix variable Name_ and returns its index, or -1 for ragged or
    ''' non-numeric input. Rows are split by line breaks or semicolons, and entries by spaces, tabs
    ''' or commas.
    ''' </summary>
    Function SymToMatrix_(ByVal f As String, ByVal Name_ As String) As Integer
        Dim i, j As Integer
        Dim varray() As String
        Dim matrix1(,) As Double
        ' Normalize separators so that one space splits entries and one ';' splits rows; a first
        ' line "1, 2" and a second line "3  4" become "1 2;3 4".
        f = RegReplace(f.Replace(vbTab, " "), " {2,}", " ")
        f = f.Replace(vbCr, "")
        f = f.Replace(vbLf, ";")
        f = f.Replace(",", " ")
        Dim reg As Regex = New Regex(" {2,}")
        f = reg.Replace(f, " ")
        reg = New Regex(" ; | ;|; ")
        f = reg.Replace(f, ";")
        reg = New Regex(";{2,}")
        f = reg.Replace(f, ";")
        ' Only one leading and one trailing ';' or space is removed, since runs were already
        ' collapsed above.
        If f.EndsWith(";") Then f = Mid(f, 1, f.Length - 1)
        If f.StartsWith(";") Then f = Mid(f, 2, f.Length - 1)
        If f.EndsWith(" ") Then f = Mid(f, 1, f.Length - 1)
        If f.StartsWith(" ") Then f = Mid(f, 2, f.Length - 1)
        f = f.ToLower()
        Dim mhang() As String = f.Split(";")
        Dim m As Integer = mhang.Length
        Dim n As Integer
        Try
            m = mhang.Length - 1
            varray = mhang(0).Split(" ")
            n = varray.Length
            ' The first row fixes the column count. Rows are filled from the last one, and each
            ' must match that count or -1 is returned; CDbl failures reach the Catch and also give
            ' -1.
            ReDim matrix1(m, n - 1)
            i = m
            While i >= 0
                varray = mhang(i).Split(" ")
                If varray.Length <> n Then Return -1
                j = n
                While j > 0
                    j = j - 1
                    matrix1(i, j) = CDbl(varray(j))
                End While
                i = i - 1
            End While
            n = MathIndex(Name_)
            Math1(n).m = mhang.Length
            Math1(n).SetK(matrix1)
        Catch
            Return -1
        End Try
        Return n
    End Function
End Class
