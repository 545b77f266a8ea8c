' Matrix and optimization commands for the number form. Each routine resolves its string arguments
' against the form's symbol and matrix tables (GetSymIndex, GetMathIndex, getSymMatrix) and checks
' them, reporting any problem through DispContant and returning early; otherwise it hands the
' result to ShowMatrix. The integer-programming routine turns an objective, a comma-separated
' constraint list and per-variable settings into script text by filling placeholders in a template
' file from the application directory. It runs that text with RunCode and parses the returned
' string back into displayed values and a matrix variable. The other routines filter rows by a
' column condition, remove repeats, or pick matrix elements by mask or by linear index.
Imports System.Text
Imports System.IO
Imports TalteVio
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Arguments arrive as text, and Type_ selects the template: 1 for the GA file, 0 for the PSO
    ''' file. Var lists variable names separated by commas. Var0, Var_Min, Var_Max and Var_Type give
    ''' start values, bounds and integer flags, either as one number for all variables or as a
    ''' matrix with one element per variable.
    ''' </summary>
    Private Sub nlinProgInt(Minf As String, Condition As String, Var As String, Var0 As String, Var_Min As String, Var_Max As String, Var_Type As String, ks As String, Nbird0 As String, LoopSum0 As String, ByRef Type_ As Int16)

        Dim i As Integer, j As Integer, ColN As Integer, RowN As Integer, P As Integer
        Dim u As Integer, uv As Integer, m2 As Integer, ColX As Integer
        Dim Nbird As Integer, LoopSum As Integer '每个群体的个体数,循环次数
        Dim y0() As Double, y_Max() As Double, y_Min() As Double, Y_Type() As Boolean, K As Double
        Dim lZ As Double
        Dim m, z() As String
        Dim f1, f2, Path As String

        ' Seeded from the tick count, so start points drawn when Var0 is empty or unparsable
        ' differ between runs.
        Dim R As New Random(Environment.TickCount) '随机数产生器

        If Type_ = 1 Then
            Path = "nlinProgIntGA.sym"
        ElseIf Type_ = 0 Then
            Path = "nlinProgIntPSO.sym"
        Else
            ' Any other Type_ leaves only the directory name, which FileExists reports as missing,
            ' so the routine stops with the missing-file message.
            Path = ""
        End If
        Path = ApplicationDirectoryName & Path
        If Not My.Computer.FileSystem.FileExists(Path) Then
            DispContant("文件丢失:" & Path, False)
            Exit Sub
        End If

        ' Objective, constraints and variable list may be given as symbol names, in which case the
        ' first stored value replaces the name. Objective and constraints are lowercased to match
        ' the lowercased variable names used in the whole-word replacements further down.
        Dim LMath As Integer = GetSymIndex(Minf)
        If LMath <> -1 Then
            Minf = SymValue_.Item(LMath).ArryValue.Item(0)
        End If
        Minf = Minf.ToLower

        LMath = GetSymIndex(Condition)
        If LMath <> -1 Then
            Condition = SymValue_.Item(LMath).ArryValue.Item(0)
        End If
        Condition = Condition.ToLower

        LMath = GetSymIndex(Var)
        If LMath <> -1 Then
            Var = SymValue_.Item(LMath).ArryValue.Item(0)
        End If

        ' ColN is the last variable index, e.g. "a,b,c" gives ColN = 2 and arrays of three
        ' elements.
        z = Var.ToLower.Split(","c)
        ColN = z.Length - 1
        ReDim y0(ColN) : ReDim y_Min(ColN) : ReDim y_Max(ColN)
        ReDim Y_Type(ColN)
        ' Each of the four per-variable settings follows the same pattern. Empty uses a default, a
        ' plain number is broadcast to every variable, and an unparsable string falls back to the
        ' default. A one-element matrix is broadcast, a matrix with exactly one element per
        ' variable is copied in row-major order, and any other size aborts.
        If Var0 = "" Then
Loop11:
            For i = 0 To ColN
                ' Default start values lie in [-10, 10).
                y0(i) = 20 * (R.NextDouble - 0.5)
            Next
            GoTo Loop2
        End If
        LMath = GetMathIndex(Var0)
        If LMath = -1 Then
            Try
                lZ = CDbl(Var0)
            Catch ex As Exception
                GoTo Loop11
            End Try
Loop0:
            For i = 0 To ColN
                y0(i) = lZ
            Next
            GoTo Loop2
        End If
        If Math1(LMath).K1.Length = 1 Then
            lZ = Math1(LMath).K1(0, 0)
            GoTo Loop0
        End If
        ' Only the element count must equal the number of variables, not the shape, so a 3×1 and a
        ' 1×3 matrix both fit three variables.
        If Math1(LMath).K1.Length <> ColN + 1 Then
            DispContant("第4个参数与第3个参数不对应", False)
            Exit Sub
        End If
        Dim T2 As Integer = 0
        ' T2 walks the output array while the matrix is read row by row.
        For RowN = 0 To Math1(LMath).m - 1
            For j = 0 To Math1(LMath).K1.Length \ Math1(LMath).m - 1
                y0(T2) = Math1(LMath).K1(RowN, j)
                T2 += 1
            Next
        Next

Loop2:
        If Var_Min = "" Then
Loop12:
            For i = 0 To ColN
                ' Default lower bound when none is given; the upper default is 1024.
                y_Min(i) = -1024
            Next
            GoTo Loop4
        End If
        LMath = GetMathIndex(Var_Min)
        If LMath = -1 Then
            Try
                lZ = CDbl(Var_Min)
            Catch ex As Exception
                GoTo Loop12
            End Try
Loop1:
            For i = 0 To ColN
                y_Min(i) = lZ
            Next
            GoTo Loop4
        End If
        If Math1(LMath).K1.Length = 1 Then
            lZ = Math1(LMath).K1(0, 0)
            GoTo Loop1
        End If
        If Math1(LMath).K1.Length <> ColN + 1 Then
            DispContant("第5个参数与第3个参数不对应", False)
            Exit Sub
        End If
        T2 = 0
        For RowN = 0 To Math1(LMath).m - 1
            For j = 0 To Math1(LMath).K1.Length \ Math1(LMath).m - 1
                y_Min(T2) = Math1(LMath).K1(RowN, j)
                T2 += 1
            Next
        Next

Loop4:

        If Var_Max = "" Then
Loop13:
            For i = 0 To ColN
                y_Max(i) = 1024
            Next
            GoTo Loop6
        End If
        LMath = GetMathIndex(Var_Max)
        If LMath = -1 Then
            Try
                lZ = CDbl(Var_Max)
            Catch ex As Exception
                GoTo Loop13
            End Try
Loop3:
            For i = 0 To ColN
                y_Max(i) = lZ
            Next
            GoTo Loop6
        End If
        If Math1(LMath).K1.Length = 1 Then
            lZ = Math1(LMath).K1(0, 0)
            GoTo Loop3
        End If
        If Math1(LMath).K1.Length <> ColN + 1 Then
            DispContant("第6个参数与第3个参数不对应", False)
            Exit Sub
        End If
        T2 = 0
        For RowN = 0 To Math1(LMath).m - 1
            For j = 0 To Math1(LMath).K1.Length \ Math1(LMath).m - 1
                y_Max(T2) = Math1(LMath).K1(RowN, j)
                T2 += 1
            Next
        Next
Loop6:
        '========================================================

        If Var_Type = "" Then
Loop7:
            For i = 0 To ColN
                ' A true flag marks an integer variable, whose bounds and start value get rounded
                ' below and which is written as a y entry; false marks a continuous x variable.
                Y_Type(i) = True
            Next
            GoTo Loop8
        End If

        LMath = GetMathIndex(Var_Type)
        If LMath = -1 Then
            Try

                RowN = CInt(Var_Type)
            Catch ex As Exception
                GoTo Loop7
            End Try
Loop5:
            For i = 0 To ColN
                ' Any nonzero number makes every variable integer, and zero makes all of them
                ' continuous.
                Y_Type(i) = RowN <> 0
            Next
            GoTo Loop8
        End If
        If Math1(LMath).K1.Length = 1 Then
            RowN = CInt(Math1(LMath).K1(0, 0))
            GoTo Loop5
        End If
        If Math1(LMath).K1.Length <> ColN + 1 Then
            DispContant("第7个参数与第3个参数不对应", False)
            Exit Sub
        End If
        T2 = 0
        For RowN = 0 To Math1(LMath).m - 1
            For j = 0 To Math1(LMath).K1.Length \ Math1(LMath).m - 1
                Y_Type(T2) = CInt(Math1(LMath).K1(RowN, j)) <> 0
                T2 += 1
            Next
        Next

Loop8:





        ' K, the population size Nbird and the iteration count LoopSum are only written into the
        ' template. A population below 1 is replaced by the default 200, while LoopSum keeps
        ' whatever integer is parsed.
        If ks = "" Then
            K = 1000.0
        Else
            ks = getSymMatrix(ks)
            Try
                K = CDbl(ks)
            Catch ex As Exception
                K = 1000.0 '默认数值 1000
            End Try
        End If
        If Nbird0 = "" Then
            Nbird = 200
        Else
            Nbird0 = getSymMatrix(Nbird0)
            Try
                Nbird = CInt(Nbird0)
                If Nbird < 1 Then
                    Nbird = 200
                End If
            Catch ex As Exception
                Nbird = 200 '默认数值 每个群体个数
            End Try
        End If
        If LoopSum0 = "" Then
            LoopSum = 3000
        Else
            LoopSum0 = getSymMatrix(LoopSum0)
            Try
                LoopSum = CInt(LoopSum0)
            Catch ex As Exception
                LoopSum = 3000
            End Try
        End If

        ' RowN and ColX are reused here as running counts of integer and continuous variables.
        ' They give each variable's 1-based index within its own group and, after the loop, the
        ' sizes written to @Ny and @Nx.
        RowN = 0
        ColX = 0
        Var = ""
        For i = 0 To ColN
            ' Reversed bounds are swapped so the clamping below works.
            If y_Max(i) < y_Min(i) Then
                lZ = y_Max(i) : y_Max(i) = y_Min(i) : y_Min(i) = lZ
            End If
            If Y_Type(i) Then
                RowN += 1
                ' Integer bounds are moved inward to whole numbers: CInt rounds to nearest, then
                ' the step back keeps the bound inside the range. E.g. y_Max 3.6 becomes 4 then 3,
                ' and y_Min 2.4 becomes 2 then 3.
                P = CInt(y_Max(i))
                If P > y_Max(i) Then
                    P -= 1
                End If
                y_Max(i) = P
                P = CInt(y_Min(i))
                If P < y_Min(i) Then
                    P += 1
                End If
                y_Min(i) = P
                P = CInt(y0(i))
                y0(i) = P

            Else
                ColX += 1
            End If
            ' The start value is clamped into the (possibly rounded) bounds, so an integer start
            ' stays whole.
            If y0(i) > y_Max(i) Then y0(i) = y_Max(i) Else If y0(i) < y_Min(i) Then y0(i) = y_Min(i)
            If Y_Type(i) Then
                ' Each variable contributes three assignment lines to the text that replaces @Z.
                Var += "y0(" & RowN.ToString & ")" & "=" & y0(i).ToString & vbNewLine & "y_Max(" & RowN.ToString & ")" & "=" & y_Max(i).ToString & vbNewLine
                Var += "y_Min(" & RowN.ToString & ")" & "=" & y_Min(i).ToString & vbNewLine
                ' Names are first replaced by #(k) or &(k), not y(k) or x(k), so a later user
                ' variable named x or y cannot match text inserted for an earlier one. E.g. with
                ' integer variables "x,y", x becomes #(1) and y becomes #(2); only afterwards are
                ' # and & turned into y and x.
                Condition = RegReplace(Condition, "\b" & z(i) & "\b", "#" & "(" & RowN.ToString & ")")
                Minf = RegReplace(Minf, "\b" & z(i) & "\b", "#" & "(" & RowN.ToString & ")")
            Else
                Var += "x0(" & ColX.ToString & ")" & "=" & y0(i).ToString & vbNewLine & "x_Max(" & ColX.ToString & ")" & "=" & y_Max(i).ToString & vbNewLine
                Var += "x_Min(" & ColX.ToString & ")" & "=" & y_Min(i).ToString & vbNewLine
                Condition = RegReplace(Condition, "\b" & z(i) & "\b", "&" & "(" & ColX.ToString & ")")
                Minf = RegReplace(Minf, "\b" & z(i) & "\b", "&" & "(" & ColX.ToString & ")")
            End If
        Next


        m = Var

        Minf = Minf.Replace("#", "y").Replace("&", "x")
        Condition = Condition.Replace("#", "y").Replace("&", "x")
        f2 = ""
        ' Inclusive and strict comparisons are merged into > and <, so each constraint can be
        ' split on a single-character operator.
        Condition = Condition.Replace(">=", ">").Replace("=>", ">").Replace("<=", "<").Replace("=<", "<")
        Condition = Condition.Replace("≥", ">").Replace(">>", ">").Replace("≤", "<").Replace("<<", "<")
        ' Constraints are separated by commas. Each becomes a line setting z plus a squared
        ' penalty added to f0, and all of them are joined into f2, which replaces @F2.
        z = Condition.Split(","c)
        ColN = z.Length - 1
        For i = 0 To ColN
            j = z(i).IndexOf(">")
            If j <> -1 Then
                ' An operator at either end means one side is missing.
                If j + 1 = z(i).Length Or j = 0 Then
                    DispContant("第2个参数表达式有误", False)
                    Exit Sub
                End If
                ' Mid is 1-based, so Mid(s, 1, j) is the text before the operator and Mid(s, j +
                ' 2, ...) the text after it. E.g. "a>b" with j = 1 gives "a" and "b".
                Var = Mid(z(i), 1, j)

                Condition = Mid(z(i), j + 2, z(i).Length - j - 1)
loop9:
                ' For left > right, z = left - (right) is negative exactly when the constraint is
                ' broken, and only then is z^2 added to f0.
                Var = "z=" & Var & "-" & "(" & Condition & ")"
loop10:
                Var = GetShortFunctionExpress(Var)
                f2 += Var & vbNewLine & "If z<0" & vbNewLine & "f0+=z^2" & vbNewLine & "End If" & vbNewLine

            Else
                j = z(i).IndexOf("<")
                If (j <> -1) Then
                    If j + 1 = z(i).Length Or j = 0 Then
                        DispContant("第2个参数表达式有误", False)
                        Exit Sub
                    End If
                    ' For left < right the sides are swapped before jumping to the shared code,
                    ' giving z = right - (left).
                    Condition = Mid(z(i), 1, j)

                    Var = Mid(z(i), j + 2, z(i).Length - j - 1)
                    GoTo loop9

                Else
                    j = z(i).IndexOf("=")
                    If j <> -1 Then
                        Var = Mid(z(i), 1, j)

                        Condition = Mid(z(i), j + 2, z(i).Length - j - 1)
                        Var = "z=" & Var & "-" & "(" & Condition & ")"
                        Var = GetShortFunctionExpress(Var)
                        ' An equality is penalised whenever the two sides differ, so its z^2 is
                        ' added without a sign test.
                        f2 += Var & vbNewLine & "f0+=z^2" & vbNewLine

                    Else
                        ' A bare expression is treated as expression >= 0 through the same
                        ' negative-z penalty.
                        Var = "z=" & z(i)
                        GoTo loop10
                    End If
                End If
            End If
        Next i
        ' The template is read as UTF-8 and its placeholders are filled in turn. They are @K, both
        ' group sizes, the population, the loop count, the variable assignments held in m, the
        ' objective and the penalty block.
        f1 = My.Computer.FileSystem.ReadAllText(Path, System.Text.Encoding.UTF8)
        f1 = RegReplace(f1, "@K", K.ToString)
        f1 = RegReplace(f1, "@Ny", RowN.ToString)
        f1 = RegReplace(f1, "@Nx", ColX.ToString)
        f1 = RegReplace(f1, "@NB", Nbird.ToString)
        f1 = RegReplace(f1, "@LS", LoopSum.ToString)
        f1 = RegReplace(f1, "@Z", m)
        f1 = RegReplace(f1, "@F1", Minf)
        f1 = RegReplace(f1, "@F2", f2)


        ' An empty result is treated as failure. Otherwise the text holds two semicolon-separated
        ' parts, each a comma list.
        m = RunCode(f1, False)
        If m = "" Then
            DispContant("请检查输入参数是否有误", False)
            Exit Sub
        End If
        ' The second value of the first part is passed to ShowMatrix with index 0.
        Var = m.Split(";"c)(0).Split(","c)(1)

        ShowMatrix(CDbl(Var), 0)
        ' With a second output name, the second part is read as the continuous values followed by
        ' the integer values, then put back into the original variable order as a 1×n row. E.g. a
        ' (integer) and b (continuous) with part "2.5,3" give ColX = 1, so b = 2.5 and a = 3,
        ' stored as [3, 2.5].
        If Names.Length > 1 Then
            z = m.Split(";"c)(1).Split(","c)
            ' ColN was reused for the constraint count, so it is reset to the last variable index.
            ColN = y0.Length - 1
            m2 = MathIndex(Names(1))
            Math1(m2).m = 1
            ReDim Math1(m2).K1(0, ColN)
            T2 = 0
            u = 0
            For uv = 0 To ColN
                If Y_Type(uv) Then
                    Math1(m2).K1(0, uv) = CInt(z(u + ColX))
                    u += 1
                Else
                    Math1(m2).K1(0, uv) = CDbl(z(T2))
                    T2 += 1
                End If

            Next
            显示矩阵(Math1(m2).K1, 1, m2)

            ' With more than two names, the first value of the first part is shown at index 2.
            If Names.Length > 2 Then
                z = m.Split(";"c)(0).Split(","c)
                ShowMatrix(CDbl(z(0)), 2)
            End If
        End If


    End Sub
    ''' <summary>
    ''' Returns the rows of matrix a whose value in column ColN (1-based) compares to values as
    ''' condtiont demands, keeping every column. E.g. for [[1,5],[2,7],[3,9]], column 2, "&gt;" and
    ''' 6, the result is [[2,7],[3,9]].
    ''' </summary>
    Private Sub FindInCol(a As String, ColN As String, condtiont As String, values As String)
        Dim LMath As Integer = GetMathIndex(a)
        If LMath = -1 Then
            DispContant("第1个参数必须为矩阵变量", False)
            Exit Sub
        End If
        Dim ColN1, RowN, cc, Ndata As Integer, ve As Double
        Dim ctn As Int16
        Dim m As Matrix = Math1(LMath)

        ColN = getSymMatrix(ColN)
        Try
            ColN1 = CInt(ColN)
            ' ColN1 times the row count exceeding the element count means the column lies past the
            ' last one.
            If ColN1 < 1 Or ColN1 * m.m > m.K1.Length Then
                DispContant("第2个参数索引超出范围", False)
                Exit Sub
            End If
        Catch ex As Exception
            DispContant("第2个参数有误", False)
            Exit Sub
        End Try
        LMath = GetSymIndex(condtiont)
        If LMath <> -1 Then
            condtiont = SymValue_.Item(LMath).ArryValue.Item(0)
        End If


        ' The operator is coded as a sign: 0 for equal, ±1 for strict and ±2 for inclusive. It
        ' accepts the same spelling variants as the integer-programming constraints.
        If condtiont = "=" Then
            ctn = 0
        ElseIf condtiont = ">" Then
            ctn = 1
        ElseIf condtiont = ">=" Or condtiont = "=>" Or condtiont = ">>" Or condtiont = "≥" Then
            ctn = 2
        ElseIf condtiont = "<" Then
            ctn = -1
        ElseIf condtiont = "<=" Or condtiont = "=<" Or condtiont = "<<" Or condtiont = "≤" Then
            ctn = -2
        Else
            DispContant("第3个参数有误", False)
            Exit Sub
        End If
        values = getSymMatrix(values)
        Try
            ve = CDbl(values)
        Catch ex As Exception
            DispContant("第4个参数有误", False)
            Exit Sub
        End Try
        RowN = m.m - 1
        cc = m.K1.Length \ m.m - 1
        ColN1 -= 1
        ' A first pass marks matching rows and counts them, so the result can be sized before
        ' copying.
        Dim bYes(RowN) As Boolean
        Ndata = 0
        If ctn = 0 Then '"="
            For LMath = 0 To RowN
                If m.K1(LMath, ColN1) = ve Then
                    bYes(LMath) = True : Ndata += 1
                End If
            Next
        ElseIf ctn = 1 Then ' ">"
            For LMath = 0 To RowN
                If m.K1(LMath, ColN1) > ve Then
                    bYes(LMath) = True : Ndata += 1
                End If
            Next
        ElseIf ctn = 2 Then
            For LMath = 0 To RowN
                If m.K1(LMath, ColN1) >= ve Then
                    bYes(LMath) = True : Ndata += 1
                End If
            Next
        ElseIf ctn = -1 Then  '"<"
            For LMath = 0 To RowN
                If m.K1(LMath, ColN1) < ve Then
                    bYes(LMath) = True : Ndata += 1
                End If
            Next
        ElseIf ctn = -2 Then '"<="
            For LMath = 0 To RowN
                If m.K1(LMath, ColN1) <= ve Then
                    bYes(LMath) = True : Ndata += 1
                End If
            Next
        End If

        If Ndata = 0 Then
            DispContant("没有找到符合条件的数据", False)
            Exit Sub
        End If
        ' Ndata becomes the last row index of the result array.
        Ndata -= 1

        Dim y(Ndata, cc) As Double '存储结果        
        Ndata = 0
        ' RowN is reused as the inner column counter. The outer loop's end value was fixed when
        ' that loop started, so this does not change which rows are scanned.
        For LMath = 0 To RowN
            If bYes(LMath) Then
                For RowN = 0 To cc
                    y(Ndata, RowN) = m.K1(LMath, RowN)
                Next
                Ndata += 1
            End If
        Next


        ShowMatrix(y, 0)
    End Sub
    ''' <summary>
    ''' Removes repeated entries, judged across the whole matrix or, when isCol is set, by the given
    ''' 1-based column. The work is done by Run_Function; this routine checks the arguments and
    ''' displays y.
    ''' </summary>
    Private Sub RemoveRepeat(a As String, index As String, isCol As Boolean)
        Dim LMath As Integer = GetMathIndex(a)
        If LMath = -1 Then
            DispContant("第1个参数必须为矩阵变量", False)
            Exit Sub
        End If
        Dim m As Matrix = Math1(LMath)
        Dim y(0, 0) As Double '存储结果
        If isCol Then
            index = getSymMatrix(index)
            If Int32.TryParse(index, LMath) Then
                ' Same column-range test as FindInCol; the index is converted to 0-based before
                ' the call.
                If LMath < 1 Or LMath * m.m > m.K1.Length Then
                    DispContant("第2个参数范围有误", False)
                    Exit Sub
                Else
                    LMath -= 1
                    Run_Function.RemoveRepeatByCol(m.K1, y, LMath)
                End If
            Else
                DispContant("第2个参数有误", False)
                Exit Sub
            End If
        Else
            Run_Function.RemoveRepeat(m.K1, y)
        End If
        ShowMatrix(y, 0)
    End Sub
    ''' <summary>
    ''' Collects elements of matrix a into a single row, read row by row. When IsIndex is false, b
    ''' is a mask of the same shape and its nonzero entries select elements. When it is true, b
    ''' lists 1-based row-major positions to drop and everything else is kept.
    ''' </summary>
    Private Sub ReMove(a As String, b As String, ByRef IsIndex As Boolean)
        Dim LMath As Integer = GetMathIndex(a)
        If LMath = -1 Then
            DispContant("第1个参数必须为矩阵变量", False)
            Exit Sub
        End If
        Dim m1 As Matrix = Math1(LMath)
        LMath = GetMathIndex(b)
        If LMath = -1 Then
            DispContant("第2个参数必须为矩阵变量", False)
            Exit Sub
        End If
        Dim m2 As Matrix = Math1(LMath)
        Dim Ndata, RowN, cc, ColN, RowN1, ColN1, ColIndex, RowIndex As Integer
        Dim Bn(0, 0) As Boolean
        If Not IsIndex Then
            If Not m1.m = m2.m Or Not m1.K1.Length = m2.K1.Length Then
                DispContant("第1、2个参数矩阵变量维数不一致", False)
                Exit Sub
            End If
            ' Ndata starts at -1 so that after counting it is the last index of the result row,
            ' and -1 means nothing was selected.
            Ndata = -1
            RowN = m1.m - 1 : cc = m1.K1.Length \ m1.m - 1
            For LMath = 0 To RowN
                For ColN = 0 To cc
                    If Not m2.K1(LMath, ColN) = 0 Then Ndata += 1
                Next
            Next
        Else
            RowN = m1.m - 1 : cc = m1.K1.Length \ m1.m - 1
            ' Bn starts all True and each listed position is cleared, so a position listed twice
            ' is dropped only once.
            ReDim Bn(RowN, cc)
            For LMath = 0 To RowN
                For ColN = 0 To cc
                    Bn(LMath, ColN) = True
                Next
            Next
            RowN1 = m2.m - 1 : ColN1 = m2.K1.Length \ m2.m - 1
            ' cc is temporarily the column count for the index arithmetic and is restored to the
            ' last column index afterwards.
            cc += 1
            For LMath = 0 To RowN1
                For ColN = 0 To ColN1
                    Ndata = CInt(m2.K1(LMath, ColN))
                    If Ndata < 1 Or Ndata > m1.K1.Length Then
                        DispContant("第2个参数第" & (LMath + 1).ToString & "行" & (ColN + 1).ToString & "列数据索引超出范围", False)
                        Exit Sub
                    End If
                    ' A 1-based linear index maps to row and column through a Mod that treats 0 as
                    ' the last column. E.g. with 3 columns, index 5 gives column 2 and row 1, i.e.
                    ' 0-based (1,1), and index 6 gives column 3 and row 1.
                    ColIndex = Ndata Mod cc
                    If ColIndex = 0 Then
                        ColIndex = cc
                    End If
                    RowIndex = (Ndata - ColIndex) \ cc
                    ColIndex -= 1 : Bn(RowIndex, ColIndex) = False

                Next
            Next
            Ndata = -1
            cc -= 1
            For LMath = 0 To RowN
                For ColN = 0 To cc
                    If Bn(LMath, ColN) Then Ndata += 1
                Next
            Next
        End If
        If Ndata = -1 Then
            DispContant("没有数据被筛选出来", False)
            Exit Sub
        End If
        ' The result is one row of Ndata + 1 elements, filled in the same row-major order used for
        ' counting.
        Dim m(0, Ndata) As Double

        Ndata = 0
        If Not IsIndex Then
            For LMath = 0 To RowN
                For ColN = 0 To cc
                    If Not m2.K1(LMath, ColN) = 0 Then
                        m(0, Ndata) = m1.K1(LMath, ColN) : Ndata += 1
                    End If
                Next
            Next
        Else
            For LMath = 0 To RowN
                For ColN = 0 To cc
                    If Bn(LMath, ColN) Then
                        m(0, Ndata) = m1.K1(LMath, ColN) : Ndata += 1
                    End If
                Next
            Next

        End If

        ShowMatrix(m, 0)

    End Sub
End Class
