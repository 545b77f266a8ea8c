' Fits the parameters of a user-supplied formula by filling a GA or PSO script template, running
' it, and storing the fitted parameters in a matrix. The first three arguments are resolved
' through the symbol table into the formula, the parameter names and the variable names. The
' formula is then rewritten into an a(i)/x(j,i) residual expression. Two-column start values and
' bounds are gathered for each parameter, along with a data matrix and a per-row matrix from the
' fourth argument, and written to a temp file in a fixed ';', ',' and '|' layout. Placeholders in
' the template are then substituted, the script is run, and its output is parsed into the matrix
' named first in Names. Input errors are reported through DispContant and end the method before
' the temp file is written.
Imports TalteVio
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    '-------------非线性拟合
    Private Sub nlinFitPlural(ByVal var() As String, ByRef TYpe_ As Short)
        Dim FNx As String
        Dim xvar(), ParaName() As String

        Dim I_ As Integer, sub_i As Integer
        ' Each per-parameter array gets two columns further down: k1 holds lower bounds, k2 holds
        ' upper bounds and INp1 holds start values. Pmaxmin holds the data matrix and Mm holds the
        ' per-row matrix from the fourth argument.
        Dim Pmaxmin(,), k1(,), k2(,), Mm(,), INp1(,) As Double
        ReDim xvar(0)
        ReDim ParaName(0)
        ReDim Pmaxmin(0, 0)
        ReDim k1(0, 0)
        ReDim k2(0, 0)
        ReDim Mm(0, 0)
        ReDim INp1(0, 0)
        Dim k, count_ As Double
        Dim I_2 As Integer, MN_ As Integer, NP_ As Integer, LoopN_ As Integer
        Dim I_3 As Integer
        Dim FN_ As String
        ' Seeded from the tick count, so the start values drawn when the sixth argument is absent
        ' differ from run to run.
        Dim RND1 As New Random(System.Environment.TickCount)
        '寻找函数
        If TYpe_ = 0 Then
            ' TYpe_ picks the template script; any value other than 0 or 1 gives an empty path,
            ' which fails the existence check below.
            FN_ = ApplicationDirectoryName & "nlinFitPluralGA.sym"
        ElseIf TYpe_ = 1 Then
            FN_ = ApplicationDirectoryName & "nlinFitPluralPSO.sym"
        Else
            FN_ = ""
        End If
        If My.Computer.FileSystem.FileExists(FN_) = False Then
            DispContant("文件丢失:" & FN_, False)
            Return
        End If
        '计算公式
        I_ = GetSymIndex(var(0))
        ' Each of the first three arguments may name a stored symbol, in which case its first
        ' stored value is used; otherwise the argument text itself is taken.
        If I_ <> -1 Then
            FNx = SymValue_.Item(I_).ArryValue.Item(0)
        Else
            FNx = var(0)
        End If

        FNx = FNx.ToLower
        '------------------------------
        '寻找参数名称
        I_ = GetSymIndex(var(1))
        If I_ <> -1 Then
            var(1) = SymValue_.Item(I_).ArryValue.Item(0)
        End If


        ' Names are split on commas as typed, and their order fixes each parameter's index i in
        ' a(i).
        ParaName = var(1).ToLower.Split(",")
        '--------------------------------------------
        '搜寻自变量名称------------------------
        I_ = GetSymIndex(var(2))
        If I_ <> -1 Then
            var(2) = SymValue_.Item(I_).ArryValue.Item(0)
        End If
        xvar = var(2).ToLower.Split(",")

        '处理函数参数名称
        '将自变量整理为x(j,k)表示-----------------------
        For I_ = 0 To ParaName.Length - 1
            ' Placeholders # and & stand in for a and x during the rewriting, so a parameter or
            ' variable literally named a or x cannot match text inserted by an earlier
            ' replacement. With parameters k,b and variable t, 'k*t+b' becomes '#(0)*&(j,0)+#(1)'.
            FNx = RegReplace(FNx, "\b" & ParaName(I_) & "\b", "#(" & I_.ToString & ")")
        Next
        For I_ = 0 To xvar.Length - 1
            FNx = RegReplace(FNx, "\b" & xvar(I_) & "\b", "&(j," & I_.ToString & ")")
        Next
        FNx = FNx.Replace("#", "a").Replace("&", "x")
        ' The example becomes 'a(0)*x(j,0)+a(1)', passes through GetShortFunctionExpress, and gets
        ' '-x(j,1)' appended, making it a residual against the data column just past the listed
        ' variables.
        FNx = GetShortFunctionExpress(FNx) & "-x(j," & xvar.Length.ToString & ")"
        '------------------------------------------------
        'pmin
        I_ = GetMathIndex(var(3))
        If I_ = -1 Then
            Try
                k = CDbl(var(3))
            Catch ex As Exception
                DispContant("第4个参数有误", False)
                Return
            End Try
            ' I_2 flags a scalar fourth argument (1) versus a matrix (0); it is reused for the
            ' population size once Mm has been expanded.
            I_2 = 1
        Else
            ' K1.Length / m is the column count, and a value above 2.5 means three or more
            ' columns; for example, 4 rows with 12 elements gives 3.
            If Math1(I_).K1.Length / Math1(I_).m > 2.5 Then
                DispContant("第4个矩阵列数不能大于2", False)
                Return
            End If
            Mm = Math1(I_).K1
            I_2 = 0
        End If
        ' Pmaxmin
        I_ = GetMathIndex(var(4))
        If I_ = -1 Then
            DispContant("第5个参数有误", False)
            Return
        End If
        ' Integer division gives the column count, which must be exactly twice the number of
        ' variable names.
        If Math1(I_).K1.Length \ Math1(I_).m <> xvar.Length * 2 Then
            DispContant("第5个参数与第3个参数不对应", False)
            Return
        End If
        Pmaxmin = Math1(I_).K1

        ' MN_ is the last data row index, and Mm is brought to one row per data row.
        MN_ = Math1(I_).m - 1
        If I_2 = 0 Then
            ' A one-row matrix is copied to every data row: [3, 7] against 5 data rows gives five
            ' rows of (3, 7), and a one-element [3] gives (3, 0).
            If Mm.GetLength(0) = 1 Then
                '只有设置参数下限的矩阵情况
                k = Mm(0, 0)
                If Mm.Length = 2 Then
                    count_ = Mm(0, 1)
                Else
                    count_ = 0
                End If
                ReDim Mm(MN_, 1)
                For I_ = 0 To MN_
                    Mm(I_, 0) = k
                    Mm(I_, 1) = count_
                Next
            ElseIf Mm.GetLength(0) <> MN_ + 1 Then
                DispContant("第4、5个矩阵变量维数不对应", False)
                Return
            End If
        Else
            ' A scalar gives Mm a single column, which later means only one Mm block is written.
            ReDim Mm(MN_, 0)
            For I_ = 0 To MN_
                Mm(I_, 0) = k
            Next
        End If
        ''--------------------------------
        NP_ = ParaName.Length - 1
        ReDim INp1(NP_, 1)
        ReDim k2(NP_, 1)
        ReDim k1(NP_, 1)

        '处理变量初始值---------------------------------
        If var.Length >= 6 Then
            I_ = GetMathIndex(var(5))
            If I_ = -1 Then
                Try
                    k = CDbl(var(5))
                Catch ex As Exception
                    DispContant("第6个变量有误", False)
                    Return
                End Try
                For I_ = 0 To NP_
                    INp1(I_, 0) = k
                Next
            Else
                If Math1(I_).m = 1 Then
                    k = Math1(I_).K1(0, 0)

                    If Math1(I_).K1.Length = 2 Then
                        count_ = Math1(I_).K1(0, 1)
                    ElseIf Math1(I_).K1.Length > 2 Then
                        DispContant("第6个矩阵变量列数不能超过2", False)
                        Return
                    Else
                        count_ = 0
                    End If

                    For I_ = 0 To NP_
                        INp1(I_, 0) = k
                        INp1(I_, 1) = count_
                    Next
                Else
                    If Math1(I_).m <> NP_ + 1 Then
                        DispContant("第2、6个变量不对应", False)
                        Return
                    End If
                    '矩阵
                    If Math1(I_).m = Math1(I_).K1.Length Then
                        For sub_i = 0 To NP_
                            INp1(sub_i, 0) = Math1(I_).K1(sub_i, 0)
                        Next
                    ElseIf Math1(I_).m * 2 = Math1(I_).K1.Length Then
                        For sub_i = 0 To NP_
                            INp1(sub_i, 0) = Math1(I_).K1(sub_i, 0)
                            INp1(sub_i, 1) = Math1(I_).K1(sub_i, 1)
                        Next
                    Else
                        DispContant("第6个矩阵变量列数不能超过2", False)
                        Return
                    End If
                End If
            End If
        Else
            '没有参数置随机初值
            For I_ = 0 To NP_
                ' Without start values, column 0 is drawn uniformly from [-10, 10): NextDouble
                ' 0.75 gives 0.25 * 20 = 5. Column 1 stays 0.
                INp1(I_, 0) = (RND1.NextDouble - 0.5) * 20
            Next
        End If
        '-----------------------------------------
        '变量下限
        If var.Length >= 7 Then
            I_ = GetMathIndex(var(6))
            If I_ = -1 Then
                Try
                    k = CDbl(var(6))
                Catch ex As Exception
                    DispContant("第7个变量有误", False)
                    Return
                End Try
                For I_ = 0 To NP_
                    k1(I_, 0) = k
                Next
            Else
                If Math1(I_).m = 1 Then
                    k = Math1(I_).K1(0, 0)

                    If Math1(I_).K1.Length = 2 Then
                        count_ = Math1(I_).K1(0, 1)
                    ElseIf Math1(I_).K1.Length > 2 Then
                        DispContant("第7个矩阵变量列数不能超过2", False)
                        Return
                    Else
                        count_ = 0
                    End If
                    For I_ = 0 To NP_
                        k1(I_, 0) = k
                        k1(I_, 1) = count_
                    Next
                Else
                    If Math1(I_).m <> NP_ + 1 Then
                        DispContant("第2、7个变量不对应", False)
                        Return
                    End If
                    If Math1(I_).m = Math1(I_).K1.Length Then
                        For sub_i = 0 To NP_
                            k1(sub_i, 0) = Math1(I_).K1(sub_i, 0)
                            ' A one-column lower-bound matrix gets -100 as the column 1 bound,
                            ' mirrored by 100 for the upper bound below. A scalar bound instead
                            ' leaves column 1 at 0.
                            k1(sub_i, 1) = -100
                        Next
                    ElseIf Math1(I_).m * 2 = Math1(I_).K1.Length Then
                        For sub_i = 0 To NP_
                            k1(sub_i, 0) = Math1(I_).K1(sub_i, 0)
                            k1(sub_i, 1) = Math1(I_).K1(sub_i, 1)
                        Next
                    Else
                        DispContant("第7个矩阵变量列数不能超过2", False)
                        Return
                    End If
                End If
            End If
        Else
            For I_ = 0 To NP_
                ' With no lower-bound argument both columns default to -512; with no upper-bound
                ' argument both default to 512.
                k1(I_, 0) = -512
                k1(I_, 1) = -512
            Next
        End If
        '------------变量上限
        If var.Length >= 8 Then
            I_ = GetMathIndex(var(7))
            If I_ = -1 Then
                Try
                    k = CDbl(var(7))
                Catch ex As Exception
                    DispContant("第8个变量有误", False)
                    Return
                End Try
                For I_ = 0 To NP_
                    k2(I_, 0) = k
                Next
            Else
                If Math1(I_).m = 1 Then
                    k = Math1(I_).K1(0, 0)

                    If Math1(I_).K1.Length = 2 Then
                        count_ = Math1(I_).K1(0, 1)
                    ElseIf Math1(I_).K1.Length > 2 Then
                        DispContant("第8个矩阵变量列数不能超过2", False)
                        Return
                    Else
                        count_ = 0
                    End If
                    For I_ = 0 To NP_
                        k2(I_, 0) = k
                        k2(I_, 1) = count_
                    Next
                Else
                    If Math1(I_).m <> NP_ + 1 Then
                        DispContant("第2、8个变量不对应", False)
                        Return
                    End If
                    If Math1(I_).m = Math1(I_).K1.Length Then
                        For sub_i = 0 To NP_
                            k2(sub_i, 0) = Math1(I_).K1(sub_i, 0)
                            k2(sub_i, 1) = 100
                        Next
                    ElseIf Math1(I_).m * 2 = Math1(I_).K1.Length Then
                        For sub_i = 0 To NP_
                            k2(sub_i, 0) = Math1(I_).K1(sub_i, 0)
                            k2(sub_i, 1) = Math1(I_).K1(sub_i, 1)
                        Next
                    Else
                        DispContant("第8个矩阵变量列数不能超过2", False)
                        Return
                    End If
                End If
            End If
        Else
            For I_ = 0 To NP_
                k2(I_, 0) = 512
                k2(I_, 1) = 512
            Next
        End If
        ' For each parameter and each column, reversed bounds are swapped and the start value is
        ' clamped into them: bounds (5, -2) with start 9 become (-2, 5) with start 5.
        For I_ = 0 To NP_
            If k2(I_, 0) < k1(I_, 0) Then
                k = k2(I_, 0)
                k2(I_, 0) = k1(I_, 0)
                k1(I_, 0) = k
            End If
            If INp1(I_, 0) > k2(I_, 0) Then
                INp1(I_, 0) = k2(I_, 0)
            ElseIf INp1(I_, 0) < k1(I_, 0) Then
                INp1(I_, 0) = k1(I_, 0)
            End If
            If k2(I_, 1) < k1(I_, 1) Then
                k = k2(I_, 1)
                k2(I_, 1) = k1(I_, 1)
                k1(I_, 1) = k
            End If
            If INp1(I_, 1) > k2(I_, 1) Then
                INp1(I_, 1) = k2(I_, 1)
            ElseIf INp1(I_, 1) < k1(I_, 1) Then
                INp1(I_, 1) = k1(I_, 1)
            End If
        Next
        '--------------------------------------------------------------------------------------------
        '粒子群大小
        If var.Length >= 9 Then
            Try
                ' Population size comes from getSymMatrix, and results below 1 or that fail to
                ' convert fall back to 200. The loop limit and tolerance below have only the
                ' conversion fallback, with no range check.
                I_2 = CInt(getSymMatrix(var(8)))
                If I_2 < 1 Then I_2 = 200
            Catch ex As Exception
                I_2 = 200
            End Try
        Else
            I_2 = 200
        End If
        '最大循环次数
        If var.Length >= 10 Then
            Try
                LoopN_ = CInt(getSymMatrix(var(9)))
            Catch ex As Exception
                LoopN_ = 3000
            End Try
        Else
            LoopN_ = 3000
        End If
        '迭代误差
        If var.Length >= 11 Then
            Try
                count_ = CDbl(getSymMatrix(var(10)))
            Catch ex As Exception
                count_ = 0.000000000001
            End Try

        Else
            count_ = 0.000000000001
        End If

        '----------------------------------------------
        Dim TFile As String, Fnr As String
        ' The temp file is only appended to here, so the script sees exactly this write order:
        ' start values, lower bounds, upper bounds, data, then Mm.
        TFile = Run_Function.GetTempFilePath()
        Fnr = ""
        ' The header has six ';'-terminated rows, each listing one value per parameter followed by
        ' a comma: start column 0, start column 1, lower 0, lower 1, upper 0 and upper 1. A '|'
        ' ends the header.
        NP_ = ParaName.Length - 1
        '初始变量
        For I_ = 0 To NP_
            Fnr &= INp1(I_, 0).ToString & ","
        Next
        Fnr &= ";"
        For I_ = 0 To NP_
            Fnr &= INp1(I_, 1).ToString & ","
        Next
        Fnr &= ";"
        '变量范围
        For I_ = 0 To NP_
            Fnr &= k1(I_, 0).ToString & ","
        Next
        Fnr &= ";"
        For I_ = 0 To NP_
            Fnr &= k1(I_, 1).ToString & ","
        Next
        Fnr &= ";"
        For I_ = 0 To NP_
            Fnr &= k2(I_, 0).ToString & ","
        Next
        Fnr &= ";"
        For I_ = 0 To NP_
            Fnr &= k2(I_, 1).ToString & ","
        Next
        Fnr &= "|"
        System.IO.File.AppendAllText(TFile, Fnr, System.Text.Encoding.UTF8)
        Fnr = ""
        '数据
        MN_ = Pmaxmin.GetLength(0)
        ' Data is written column by column: MN_ becomes the last row index and NP_ is reused as
        ' the last column index, with each column ending in ';'.
        NP_ = Pmaxmin.Length \ MN_ - 1
        MN_ = MN_ - 1
        '写入文件
        I_3 = 0
        For sub_i = 0 To NP_
            For I_ = 0 To MN_
                Fnr &= Pmaxmin(I_, sub_i).ToString & ","
                I_3 += 1
                ' I_3 counts values across the data and Mm loops, and every 512 values the buffer
                ' is flushed so Fnr stops growing. The last partial buffer is appended after the
                ' loops.
                If I_3 >= 512 Then
                    I_3 = 0
                    System.IO.File.AppendAllText(TFile, Fnr, System.Text.Encoding.UTF8)
                    Fnr = ""
                End If
            Next
            Fnr &= ";"
        Next
        For I_ = 0 To MN_
            Fnr &= Mm(I_, 0).ToString & ","
            I_3 += 1
            If I_3 >= 512 Then
                I_3 = 0
                System.IO.File.AppendAllText(TFile, Fnr, System.Text.Encoding.UTF8)
                Fnr = ""
            End If

        Next
        ' Length differs from the row count only when Mm has two columns, in which case a second
        ' ';'-separated block follows.
        If Mm.Length <> Mm.GetLength(0) Then
            Fnr &= ";"
            '写入文件
            For I_ = 0 To MN_
                Fnr &= Mm(I_, 1).ToString & ","
                I_3 += 1
                If I_3 >= 512 Then
                    I_3 = 0
                    System.IO.File.AppendAllText(TFile, Fnr, System.Text.Encoding.UTF8)
                    Fnr = ""
                End If

            Next

        End If
        '结束写入
        System.IO.File.AppendAllText(TFile, Fnr, System.Text.Encoding.UTF8)
        '读取文件
        FN_ = My.Computer.FileSystem.ReadAllText(FN_, System.Text.Encoding.UTF8)
        ' The placeholders receive the population size, loop limit, tolerance, temp file path and
        ' rewritten formula. @F goes last, so the formula text is never scanned by the other
        ' substitutions.
        FN_ = RegReplace(FN_, "@NB", I_2.ToString)
        FN_ = RegReplace(FN_, "@LS", LoopN_.ToString)
        FN_ = RegReplace(FN_, "@ER", count_.ToString)
        FN_ = RegReplace(FN_, "@PF", TFile)
        FN_ = RegReplace(FN_, "@F", FNx)
        '------------------------------------------------
        FN_ = RunCode(FN_, False)
        ' An empty result means the run failed; nothing has been stored yet, so the target matrix
        ' keeps its old contents.
        If FN_ = "" Then
            DispContant("函数执行命令出错,请检查输入参数是否有误", False)
            Return
        End If
        Dim ss() As String, nn() As String
        ' The result is ';'-separated: field 1 holds the fitted parameters as comma-separated
        ' pairs (column 0, then column 1 for each parameter), and field 0 holds two further
        ' numbers.
        ss = FN_.Split(";")
        '读取参数
        nn = ss(1).Split(",")

        NP_ = ParaName.Length - 1
        ' The first output name selects the receiving matrix, which is resized to one row per
        ' parameter with two columns; 3 parameters read six numbers from field 1.
        I_ = MathIndex(Names(0))
        ReDim Math1(I_).K1(NP_, 1)
        I_3 = 0
        For sub_i = 0 To NP_
            Math1(I_).K1(sub_i, 0) = CDbl(nn(I_3))
            I_3 += 1
            Math1(I_).K1(sub_i, 1) = CDbl(nn(I_3))
            I_3 += 1
        Next

        Math1(I_).m = NP_ + 1

        显示矩阵(Math1(I_).K1, NP_ + 1, I_)

        ' When a second output name is given, the two numbers of field 0 are passed to ShowMatrix
        ' with indices 1 and 2.
        If Names.Length > 1 Then
            nn = ss(0).Split(",")
            ShowMatrix(CDbl(nn(0)), 1)
            ShowMatrix(CDbl(nn(1)), 2)
        End If

    End Sub
End Class
