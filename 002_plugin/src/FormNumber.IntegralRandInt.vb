' Provides three matrix commands for the form: a multiple integral evaluated through an external
' script template, a generator of a random sequence of integers inside a range, and a midpoint
' interpolation that doubles a matrix's resolution. IntergalMultiple2 gathers per-variable bounds
' into arrays and writes them to a temporary file. It then fills the placeholders of the template,
' runs it with RunCode and reads the comma-separated result back into the matrix named by
' Names(0). RandInt fills whole passes over the range itself and hands any leftover count to the
' recursive RandInt_Call, which shares its two output arrays and fill counters by reference.
Imports ExpressionValue
Imports System.Math
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Arguments are the expression (or a symbol holding it), a sample count, then triplets of
    ''' symbol, lower bound and upper bound, so there are 5, 8, 11… entries.
    ''' </summary>
    Private Sub IntergalMultiple2(ByVal a() As String)

        ' The script template must sit in the application directory; without it the command stops
        ' before any argument is checked.
        Dim PH As String = ApplicationDirectoryName & "IntergalMultiple2.sym"
        If My.Computer.FileSystem.FileExists(PH) = False Then DispContant("文件丢失:" & PH, False) : Exit Sub

        Dim n As Integer
        Dim npara As Integer = a.Length
        ' Fewer than 5 arguments, or a count not of the form 5+3k, jumps to the same error
        ' message.
        If npara < 5 Then GoTo eeer
        n = (npara - 5) Mod 3
        If n <> 0 Then
eeer:
            DispContant("IntergalMultiple2函数接收的参数个数有误", False)
            Exit Sub
        End If
        ' n0 is the last triplet index, not the count: 5 arguments give n0 = 0, 8 give n0 = 1.
        Dim n0 As Integer = (npara - 5) \ 3 '小块数目
        npara -= 1
        Dim IndexMath As Integer
        Dim i1 As Integer
        Dim j1 As Integer
        Dim Length As Integer
        Dim nx As Integer = 1
        Dim ny As Integer = 1
        ' Checks the lower/upper pair of each triplet, starting at a(3) and stepping 3 per
        ' triplet. The first matrix bound fixes nx (rows) and ny (total elements). Later matrices
        ' must be 1x1 or match both.
        IndexMath = 3
        While IndexMath < npara
            n = GetMathIndex(a(IndexMath))
            If n <> -1 Then '矩阵要求每一个变量的维数相同
                If nx = 1 And ny = 1 Then
                    nx = Math1(n).m
                    ny = Math1(n).K1.Length
                Else
                    ' A 1x1 matrix always passes, so scalar bounds can be mixed freely with
                    ' same-sized matrix bounds.
                    If (Math1(n).m <> 1 Or Math1(n).K1.Length <> 1) And (Math1(n).m <> nx Or Math1(n).K1.Length <> ny) Then
                        DispContant("第" & (IndexMath + 1).ToString & "矩阵变量维数不对应", False)
                        Exit Sub
                    End If
                End If
            End If
            IndexMath += 1
            n = GetMathIndex(a(IndexMath))
            If n <> -1 Then '矩阵要求每一个变量的维数相同
                If nx = 1 And ny = 1 Then
                    nx = Math1(n).m
                    ny = Math1(n).K1.Length
                Else
                    If (Math1(n).m <> 1 Or Math1(n).K1.Length <> 1) And (Math1(n).m <> nx Or Math1(n).K1.Length <> ny) Then
                        DispContant("第" & (IndexMath + 1).ToString & "矩阵变量维数不对应", False)
                        Exit Sub
                    End If
                End If
            End If
            IndexMath += 2
        End While
        ' Derives sizes from the total element count. For a 2x3 bound, ny = 6 gives n5 = 5 as the
        ' last flat index, ny becomes 6\2-1 = 2 and nx becomes 1, both last indexes.
        Length = ny - 1
        Dim n5 As Integer = Length
        ny \= nx
        ny -= 1
        nx -= 1

        ' Row i of A1/B1 holds the lower/upper bound of variable i for every element position,
        ' flattened row by row.
        Dim A1(,) As Double = New Double(n0, Length) {}
        Dim B1(,) As Double = New Double(n0, Length) {}
        Dim SymName(n0) As String
        n = GetSymIndex(a(0))
        Dim f0 As String
        If n <> -1 Then
            f0 = SymValue_.Item(n).ArryValue.Item(0) '符号的值
        Else
            f0 = a(0)
        End If
        ' A sample count that is missing, unparsable or below 1 falls back to 1000.
        a(1) = getSymMatrix(a(1))
        Dim Nbs As Integer = 0
        Try
            Nbs = CInt(a(1))
        Catch EX As Exception
        End Try
        If Nbs < 1 Then Nbs = 1000
        IndexMath = 2
        n0 = 0
        ' Walks the triplets again, this time recording each variable's name and bounds. n0 is
        ' reused as the running variable index.
        While IndexMath <= npara
            n = GetSymIndex(a(IndexMath))
            If n <> -1 Then
                SymName(n0) = SymValue_.Item(n).ArryValue.Item(0) '符号的值
            Else
                SymName(n0) = a(IndexMath)
            End If
            IndexMath += 1
            Dim x2 As Double
            Dim x1 As Double
            n = GetMathIndex(a(IndexMath))
            If n = -1 Then
                Try
                    x1 = CDbl(a(IndexMath)) '矩阵下限
                Catch ex As Exception
                    DispContant("第" & (IndexMath + 1).ToString & "参数有误", False)
                    Exit Sub
                End Try
            Else
                ' A 1x1 matrix bound counts as a scalar. A larger one is copied element by element
                ' and skips the broadcast loop below via the label.
                If Math1(n).K1.Length = 1 Then
                    x1 = Math1(n).K1(0, 0)
                Else
                    Length = 0
                    For i1 = 0 To nx
                        For j1 = 0 To ny
                            A1(n0, Length) = Math1(n).K1(i1, j1)
                            Length += 1
                        Next
                    Next
                    GoTo ers0
                End If
            End If
            ' A scalar lower bound is repeated into every element position.
            For Length = 0 To n5
                A1(n0, Length) = x1
            Next
ers0:
            IndexMath += 1
            n = GetMathIndex(a(IndexMath))
            If n = -1 Then '矩阵上限
                Try
                    x2 = CDbl(a(IndexMath))
                Catch ex As Exception
                    DispContant("第" & (IndexMath + 1).ToString & "参数有误", False)
                    Exit Sub
                End Try
            Else
                If Math1(n).K1.Length = 1 Then
                    x2 = Math1(n).K1(0, 0)
                Else
                    Length = 0
                    For i1 = 0 To nx
                        For j1 = 0 To ny
                            B1(n0, Length) = Math1(n).K1(i1, j1)
                            Length += 1
                        Next
                    Next
                    GoTo ers1
                End If
            End If
            ' Same broadcast for a scalar upper bound.
            For Length = 0 To n5
                B1(n0, Length) = x2
            Next
ers1:
            n0 += 1
            IndexMath += 1
        End While
        Dim TmpPath As String = Run_Function.GetTempFilePath()
        Dim fValue As String = ""
        n0 -= 1
        ' Renames each variable to x(i). The lookbehind skips text already prefixed with #, so a
        ' later symbol named x does not hit an earlier "#x(0)". With symbols u and v, "u*v"
        ' becomes "#x(0)*#x(1)", then "x(0)*x(1)" once the # marks are removed.
        For IndexMath = 0 To n0
            f0 = RegReplace(f0, "(?<!#)\b" & SymName(IndexMath) & "\b", "#x(" & IndexMath.ToString & ")") '替换符号
        Next
        f0 = f0.Replace("#", "")
        f0 = GetShortFunctionExpress(f0)
        ' Writes per variable "lows,|highs,;". For one variable with 2 elements and bounds 0 and 1
        ' this gives "0,0,|1,1,;". The text is flushed to the file after every 257 values so the
        ' string stays short.
        j1 = 0
        For IndexMath = 0 To n0 '构造变量
            For Length = 0 To n5
                fValue = fValue & A1(IndexMath, Length).ToString & ","
                j1 += 1
                If j1 > 256 Then j1 = 0 : IO.File.AppendAllText(TmpPath, fValue, System.Text.Encoding.UTF8) : fValue = ""
            Next
            fValue = fValue & "|"
            For Length = 0 To n5
                fValue = fValue & B1(IndexMath, Length).ToString & ","
                j1 += 1
                If j1 > 256 Then j1 = 0 : IO.File.AppendAllText(TmpPath, fValue, System.Text.Encoding.UTF8) : fValue = ""
            Next
            fValue = fValue & ";"
        Next
        ' Writes whatever remains after the last flush.
        IO.File.AppendAllText(TmpPath, fValue, System.Text.Encoding.UTF8)
        ' The template's @f, @NB and @PH placeholders receive the rewritten expression, the sample
        ' count and the bounds file path.
        PH = My.Computer.FileSystem.ReadAllText(PH, System.Text.Encoding.UTF8)
        PH = RegReplace(PH, "@f", f0)
        PH = RegReplace(PH, "@NB", Nbs.ToString)
        PH = RegReplace(PH, "@PH", TmpPath) '参数路径
        ' RunCode returns the path of a result file, or an empty string when the run failed.
        Dim result As String = RunCode(PH, False)
        If result = "" Then DispContant("计算出错,请检查表达式是否有误", False) : Exit Sub
        fValue = My.Computer.FileSystem.ReadAllText(result, System.Text.Encoding.UTF8) '计算结果
        Dim v1() As String = fValue.Split(","c)
        ' The result values are read row by row into a (nx+1)x(ny+1) matrix, the shape of the
        ' bounds. When every bound is a scalar the result is 1x1.
        IndexMath = MathIndex(Names(0))
        ReDim Math1(IndexMath).K1(nx, ny)
        Math1(IndexMath).m = nx + 1
        Length = 0
        For i1 = 0 To nx
            For j1 = 0 To ny
                Math1(IndexMath).K1(i1, j1) = CDbl(v1(Length))
                Length += 1
            Next
        Next
        显示矩阵(Math1(IndexMath).K1, nx + 1, IndexMath)
        ' The result file is removed once it has been loaded and displayed.
        My.Computer.FileSystem.DeleteFile(result)
    End Sub

    ''' <summary>
    ''' Places n1+1 values spread over [a, a+c]: the midpoint first, then the lower half, then the
    ''' upper half. Each value goes at random into k1 or k2, whose fill counters advance by
    ''' reference.
    ''' </summary>
    Private Sub RandInt_Call(ByRef k1() As Double, ByRef k2() As Double, ByRef ik1 As Integer, ByRef ik2 As Integer, ByRef r As System.Random, ByRef c As Integer, ByRef a As Integer, ByRef n1 As Integer)

        Dim b As Double
        ' For ranges wider than 40 the midpoint is shifted half the time by Round((r-0.5)*10),
        ' that is by -5 to 5.
        Dim m As Double = c \ 2
        If m > 20 Then
            If 0.5 > r.NextDouble() Then
                m += Round((r.NextDouble - 0.5) * 10)
            End If
        End If
        If r.NextDouble > 0.5 Then
            k1(ik1) = m + a
            ik1 += 1
        Else
            k2(ik2) = m + a
            ik2 += 1
        End If

        ' CInt rounds to even, so n1 = 3 gives n = 0 and n1 = 5 gives n = 2. n is clipped to what
        ' remains.
        Dim n As Integer = CInt(n1 / 2 - 1)
        n1 -= 1
        If n1 >= 0 Then
            If n >= 0 Then
                If n >= n1 Then n = n1
                b = m - 1
                If b < 0 Then b = 0

                ' The left call will place n+1 values, so they are taken off the count left for
                ' the right half.
                n1 -= n
                n1 -= 1
                RandInt_Call(k1, k2, ik1, ik2, r, b, a, n)
            End If
            If n1 >= 0 Then
                ' The right half starts just above the midpoint, capped at c. Example with c = 10,
                ' a = 0, n1 = 2: it places 5, then 2 in [0,4], then 8 in [6,10].
                b = m + 1
                If b > c Then b = c
                RandInt_Call(k1, k2, ik1, ik2, r, CInt(c - b), CInt(a + b), n1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Produces a 1-row matrix of n0 integers in [a0, b0] and shuffles it loopn times. The seed
    ''' falls back to Environment.TickCount when it is empty or unparsable.
    ''' </summary>
    Private Sub RandInt(ByVal n0 As String, ByVal a0 As String, ByVal b0 As String, ByVal loopn As String, ByVal sed As String)

        Dim n5, n6, n7, l1, i1, j1, k1, k2, k3 As Integer
        Dim n8 As Integer
        If sed = "" Then
            n8 = Environment.TickCount
        Else
            sed = getSymMatrix(sed) '求符号值
            Try
                n8 = CInt(sed)
            Catch ex As Exception
                n8 = Environment.TickCount
            End Try
        End If
        Dim r As New System.Random(n8)

        n0 = getSymMatrix(n0) '求符号值
        a0 = getSymMatrix(a0) '求符号值
        b0 = getSymMatrix(b0) '求符号值
        loopn = getSymMatrix(loopn) '求符号值
        Try
            n5 = CInt(n0)
            If n5 < 1 Then DispContant("第1个参数不能小于1", False) : Exit Sub
        Catch ex As Exception
            DispContant("第1个参数有误", False)
            Exit Sub
        End Try
        Try
            k2 = CInt(a0)
        Catch ex As Exception
            DispContant("第2个参数有误", False)
            Exit Sub
        End Try
        Try
            k3 = CInt(b0)
        Catch ex As Exception
            DispContant("第3个参数有误", False)
            Exit Sub
        End Try
        ' An unparsable shuffle count defaults to 10 passes.
        Try
            i1 = CInt(loopn)
        Catch ex As Exception
            i1 = 10
        End Try
        ' n5 becomes the last index. A, k0 and B each hold n0 values.
        n5 -= 1
        Dim A(0, n5) As Double
        Dim k0(n5) As Double
        Dim B(n5) As Double

        ' Swaps the bounds when given in reverse order.
        If k3 < k2 Then l1 = k3 : k3 = k2 : k2 = l1
        j1 = 0
        k1 = 0
        l1 = k3 - k2
        ' Each pass emits every integer of the range once, starting at a random offset and
        ' wrapping around, and lasts while the remaining last index is at least the width. For 25
        ' values over 0..9, passes run at n6 = 24 and 14, leaving n6 = 4.
        For n6 = n5 To l1 Step -l1 - 1
            k3 = r.NextDouble * l1 '起始
            For n7 = 0 To l1
                If k3 > l1 Then k3 = 0
                If r.NextDouble > 0.5 Then
                    k0(j1) = k3 + k2
                    j1 += 1
                Else
                    B(k1) = k3 + k2
                    k1 += 1
                End If
                k3 += 1
            Next
        Next

        ' The leftover n6+1 values (5 in that example) are spread over the range by the recursive
        ' bisection.
        If n6 >= 0 Then RandInt_Call(k0, B, j1, k1, r, l1, k2, n6)

        ' Each shuffle pass concatenates k0 reversed with B and redistributes the elements at
        ' random. With zero or fewer passes the loop body never runs.
        For n8 = 1 To i1
            n7 = 0
            j1 -= 1
            k1 -= 1
            ' j1 and k1 are now last indexes, hence the decrement above.
            For n6 = j1 To 0 Step -1
                A(0, n7) = k0(n6)
                n7 += 1
            Next
            For n6 = 0 To k1
                A(0, n7) = B(n6)
                n7 += 1
            Next
            j1 = 0
            k1 = 0
            For n7 = 0 To n5
                If r.NextDouble > 0.5 Then
                    k0(j1) = A(0, n7)
                    j1 += 1
                Else
                    B(k1) = A(0, n7)
                    k1 += 1
                End If
            Next
        Next

        ' The final output lists k0 forward, then B.
        n7 = 0
        j1 -= 1
        k1 -= 1
        For n6 = 0 To j1
            A(0, n7) = k0(n6)
            n7 += 1
        Next
        For n6 = 0 To k1
            A(0, n7) = B(n6)
            n7 += 1
        Next
        ShowMatrix(A, 0)
    End Sub
    '=================================================================================================
    Private Sub InterpolationExpand(ByVal x0 As String)

        ' Doubles a matrix's resolution by inserting averages between neighbours, keeping original
        ' values at even indices.
        Dim n, n0, m As Integer
        n = GetMathIndex(x0)
        If n = -1 Then DispContant("参数必须为矩阵变量", False) : Exit Sub
        With Math1(n)
            Dim t1, t2, r1, c1, j As Integer
            m = .m '行
            n0 = .K1.Length \ .m '列
            Dim A(0, 0) As Double

            ' A row of N values becomes 2N-1: [1,3,5] gives [1,2,3,4,5]. A 1x1 matrix is returned
            ' unchanged.
            If m = 1 Then
                If n0 = 1 Then '矩阵为1x1
                    A(0, 0) = .K1(0, 0)
                Else
                    t2 = n0 + n0 - 2
                    n0 -= 1
                    ReDim A(0, t2)
                    A(0, 0) = .K1(0, 0)
                    t1 = 0
                    For n = 1 To n0
                        t1 += 1
                        A(0, t1) = (.K1(0, n - 1) + .K1(0, n)) / 2
                        t1 += 1
                        A(0, t1) = .K1(0, n)
                    Next
                End If
                m = 1
            Else
                ' Column vectors are handled the same way along the rows.
                If n0 = 1 Then '为列矩阵 m为行
                    t1 = m + m - 2
                    m -= 1
                    ReDim A(t1, 0)
                    A(0, 0) = .K1(0, 0)
                    n = 0
                    For n0 = 1 To m
                        n += 1
                        A(n, 0) = (.K1(n0 - 1, 0) + .K1(n0, 0)) / 2
                        n += 1
                        A(n, 0) = .K1(n0, 0)
                    Next
                    m = t1 + 1
                Else
                    ' A general m x n matrix becomes (2m-1)x(2n-1). First the first column, then
                    ' the first row, then the interior.
                    t1 = m + m - 2
                    t2 = n0 + n0 - 2
                    n0 -= 1
                    m -= 1
                    ReDim A(t1, t2)
                    A(0, 0) = .K1(0, 0) '第一行第一列

                    r1 = 0
                    For n = 1 To m
                        r1 += 1
                        A(r1, 0) = (.K1(n - 1, 0) + .K1(n, 0)) / 2
                        r1 += 1
                        A(r1, 0) = .K1(n, 0)
                    Next '第一列已赋值

                    c1 = 0
                    For j = 1 To n0
                        c1 += 1
                        A(0, c1) = (.K1(0, j - 1) + .K1(0, j)) / 2
                        c1 += 1
                        A(0, c1) = .K1(0, j)
                    Next '第一行已赋值
                    '-------------------------------------
                    r1 = 0
                    ' Each original cell adds a centre point (mean of the four corners), an edge
                    ' midpoint to its right and one below. [[0,2],[4,6]] gives
                    ' [[0,1,2],[2,3,4],[4,5,6]].
                    For n = 1 To m
                        r1 += 1
                        c1 = 0
                        For j = 1 To n0
                            c1 += 1
                            A(r1, c1) = (.K1(n - 1, j - 1) + .K1(n - 1, j) + .K1(n, j - 1) + .K1(n, j)) / 4
                            c1 += 1
                            A(r1, c1) = (.K1(n - 1, j) + .K1(n, j)) / 2
                        Next
                        r1 += 1
                        c1 = 0
                        For j = 1 To n0
                            c1 += 1
                            A(r1, c1) = (.K1(n, j - 1) + .K1(n, j)) / 2
                            c1 += 1
                            A(r1, c1) = .K1(n, j)
                        Next
                    Next
                    m = t1 + 1
                End If
            End If
            ShowMatrix(A, 0)
        End With
    End Sub
End Class
