' Turns the form's fitting inputs into a ready-to-run objective. Initialization validates the
' known-data matrix, variable names, bounds, start values and tolerance. It then either loads an
' external DLL, or rewrites the target expression, with constraint penalties or partial
' derivatives, into Visual Basic source that CreatDll compiles. Variable names become x(i,k) and
' a(k) array references, so the compiled Fun is evaluated one data row at a time. Fun_Equation
' sums a cost over the data rows through whichever entry points were prepared, and the export
' button copies the fitted A0 into FormNumber's matrix store.
Imports MathSwordDraw.MathSwordDraw1.RunClass_1
Imports System.CodeDom.Compiler
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Partial Public Class FormGAnlinfit
    Inherits Form

#Region "初始化函数"
    ''' <summary>
    ''' Returns False, through Return 0 or Return Nothing, on the first invalid input, and shows a
    ''' message only when IsCall is False. Success leaves SolveType, the A0, A_Max and A_Min arrays
    ''' and the loop settings filled. Each box's text is saved to its history only after it passes
    ''' validation.
    ''' </summary>
    Private Function Initialization() As Boolean
        IsData = False
        MMax = NumericUpDown_MMax.Value '一个抽样中的数据样本容量
        IsMathSolve = ComboBox_SolveE.SelectedIndex
        ' Seeded with the tick count so each run draws different random start values.
        Dim Rand1 As New Random(Environment.TickCount)
        Dim xName() As String = New String(0) {}
        Dim aName() As String = New String(0) {}
        Dim FunDiff() As String = New String(0) {}
        Dim Limits() As String = New String(0) {}
        Dim Index As Integer
        Dim MIndex, Num, xIndex As Integer
        Dim name1, name2 As String
        Dim s1 As String
        Dim s2 As String
        Dim xr As Regex
        ' The known-variable box names a matrix in FormNumber's store; -1 means no matrix has that
        ' name.
        Index = FormNumber.GetMathIndex(ComboBox_x.Text)
        If Index = -1 Then
            If IsCall = False Then MessageBox.Show("已知变量数据无法识别", "出错")
            Return 0
        End If
        PMath = FormNumber.Math1(Index) '获取矩阵
        ' Square brackets are turned into parentheses so indexing in the expression matches the
        ' generated code's syntax.
        ComboBox_Express.Text = ComboBox_Express.Text.Replace("[", "(").Replace("]", ")")
        If ComboBox_Express.Text.Replace(" ", "").Length = 0 Then
            If IsCall = False Then MessageBox.Show("目标表达式不能为空", "出错")
            Return 0
        End If
        AddItem(ComboBox_x) '保存已知变量历史记录
        SolveType = ComboBox_SolveType.SelectedIndex '求解类型
        '=========================获取已知变量名称=================
        name1 = ComboBox_x_Name.Text.ToLower.Replace(" ", "")
        ' Captures only the digits inside an identifier call, so "x(3)" gives "3". With CheckBox_C
        ' checked, this count form generates the names x0, x1 and x2 instead of reading a comma
        ' list.
        xr = New Regex("(?<=[a-z][a-z_\d]*\()\d+(?=\))", RegexOptions.IgnoreCase)
        If CheckBox_C.Checked And xr.IsMatch(name1) Then
            Index = xr.Match(name1).Value
            ' The captured string converts to Integer, so "x(0)" gives 0, which equals Nothing and
            ' is rejected.
            If Index = Nothing Then
                If IsCall = False Then MessageBox.Show("已知变量名称有误")
                Return 0
            End If
            ReDim xName(Index - 1)
            For j = 0 To Index - 1
                xName(j) = "x" & j.ToString
            Next
        Else
            xName = name1.Split(",")
        End If
        Index = xName.Length
        ' Each name is one column. With 3 names and PMath.m = 10 rows, K1 must hold exactly 30
        ' elements.
        If Index * PMath.m <> PMath.K1.Length Then
            If IsCall = False Then MessageBox.Show("已知变量数据矩阵列数与已知变量名称个数不一致", "出错")
            Return 0
        End If '检查名称
        ' Index becomes the last position so the loops cover every name, and the inner loop
        ' compares each pair once.
        Index -= 1
        For i = 0 To Index
            If FormNumber.NameIsApply(xName(i)) = False Then
                If IsCall = False Then MessageBox.Show("已知变量名称中的第" & (i + 1).ToString & "个名称有误", "出错")
                Return 0
            End If
            For j = i + 1 To Index
                If xName(i) = xName(j) Then
                    If IsCall = False Then MessageBox.Show("已知变量名称中的第" & (i + 1).ToString & "个名称与第" & (j + 1).ToString & "个名称重复", "出错")
                    Return 0
                End If
            Next
        Next
        AddItem(ComboBox_x_Name)
        '=========================获取要求解变量名称=================
        name2 = ComboBox_a_Name.Text.ToLower.Replace(" ", "")
        If CheckBox_C.Checked And xr.IsMatch(name2) Then
            Index = xr.Match(name2).Value
            If Index = Nothing Then
                If IsCall = False Then MessageBox.Show("未知变量名称有误")
                Return 0
            End If
            ReDim aName(Index - 1)
            For j = 0 To Index - 1
                aName(j) = "a" & j.ToString
            Next
        Else
            aName = name2.Split(",")
        End If
        Index = aName.Length - 1
        For i = 0 To Index
            If FormNumber.NameIsApply(aName(i)) = False Then
                If IsCall = False Then MessageBox.Show("求解变量名称中的第" & (i + 1).ToString & "个名称有误", "出错")
                Return 0
            End If '检查名称
            For j = i + 1 To Index
                If aName(i) = aName(j) Then
                    If IsCall = False Then MessageBox.Show("求解变量名称中的第" & (i + 1).ToString & "个名称与第" & (j + 1).ToString & "个名称重复", "出错")
                    Return 0
                End If
            Next '检查重复
        Next

        AddItem(ComboBox_a_Name) '保存求解变量名称历史记录
        ' Every per-unknown array is sized from Index, which here is the last unknown position.
        ReDim A0(Index)
        ReDim A_Max(Index)
        ReDim A_Min(Index)
        ReDim FunDiff(Index)
        '=========================获取求解变量最大值=================
        name1 = ComboBox_a_Max.Text.Replace(" ", "").ToLower
        ' The bound may be the name of a stored matrix or a plain number.
        MIndex = FormNumber.GetMathIndex(name1)
        If MIndex <> -1 Then '获取矩阵
            ' A 1-element matrix is copied to every unknown. Otherwise the element count must
            ' equal the unknown count, and the values are read row by row: a 2×2 matrix fills
            ' positions 0 and 1 from row 0, then 2 and 3 from row 1.
            If FormNumber.Math1(MIndex).K1.Length = 1 Then
                For i = 0 To Index
                    A_Max(i) = FormNumber.Math1(MIndex).K1(0, 0)
                Next
            ElseIf FormNumber.Math1(MIndex).K1.Length <> Index + 1 Then
                If IsCall = False Then MessageBox.Show("求解变量最大值矩阵变量元素个数与求解变量名称个数有误", "出错")
                Return 0
            Else
                Num = 0
                For m = 0 To FormNumber.Math1(MIndex).m - 1
                    For n = 0 To FormNumber.Math1(MIndex).K1.Length \ FormNumber.Math1(MIndex).m - 1
                        A_Max(Num) = FormNumber.Math1(MIndex).K1(m, n)
                        Num += 1
                    Next
                Next
            End If
        Else
            Try
                ' Implicit String-to-Double conversion; non-numeric text throws and is reported as
                ' a bad bound.
                Dim aMax As Double = name1
                For i = 0 To Index
                    A_Max(i) = aMax
                Next
            Catch ex As Exception
                If IsCall = False Then MessageBox.Show("求解变量最大值有误", "出错")
                Return 0
            End Try
        End If
        AddItem(ComboBox_a_Max)
        '=========================获取求解变量最小值=================
        name1 = ComboBox_aMin.Text.Replace(" ", "").ToLower
        MIndex = FormNumber.GetMathIndex(name1)
        If MIndex <> -1 Then '获取矩阵
            If FormNumber.Math1(MIndex).K1.Length = 1 Then
                For i = 0 To Index
                    A_Min(i) = FormNumber.Math1(MIndex).K1(0, 0)
                Next
            ElseIf FormNumber.Math1(MIndex).K1.Length <> Index + 1 Then
                If IsCall = False Then MessageBox.Show("求解变量最小值矩阵变量元素个数与求解变量名称个数有误", "出错")
                Return 0
            Else
                Num = 0
                For m = 0 To FormNumber.Math1(MIndex).m - 1
                    For n = 0 To FormNumber.Math1(MIndex).K1.Length \ FormNumber.Math1(MIndex).m - 1
                        A_Min(Num) = FormNumber.Math1(MIndex).K1(m, n)
                        Num += 1
                    Next
                Next
            End If
        Else
            Try
                Dim aMin As Double = name1
                For i = 0 To Index
                    A_Min(i) = aMin
                Next
            Catch ex As Exception
                If IsCall = False Then MessageBox.Show("求解变量最小值有误", "出错")
                Return 0
            End Try
        End If
        AddItem(ComboBox_aMin)
        ' Bounds entered in the wrong order are swapped, so later range checks and random draws
        ' can rely on A_Min(i) <= A_Max(i).
        For i = 0 To Index '检查最大值是否大于最小值
            If A_Min(i) > A_Max(i) Then
                Dim f1 As Double = A_Min(i)
                A_Min(i) = A_Max(i)
                A_Max(i) = f1
            End If
        Next
        '=========================获取求解变量初始值=================
        name1 = ComboBox_a0.Text.Replace(" ", "").ToLower
        ' "..." asks for random starts. The formula gives the centre (Max+Min)/2 plus up to a
        ' quarter of the range either way, so Min 0 and Max 8 give a value in (2, 6].
        If name1 = "..." Then
            For i = 0 To Index
                A0(i) = (A_Max(i) + A_Min(i) + (A_Max(i) - A_Min(i)) * (0.5 - Rand1.NextDouble)) / 2
            Next
        Else
            MIndex = FormNumber.GetMathIndex(name1)
            If MIndex <> -1 Then '获取矩阵
                If FormNumber.Math1(MIndex).K1.Length = 1 Then
                    For i = 0 To Index
                        A0(i) = FormNumber.Math1(MIndex).K1(0, 0)
                    Next
                ElseIf FormNumber.Math1(MIndex).K1.Length <> Index + 1 Then
                    If IsCall = False Then MessageBox.Show("求解变量初始值矩阵变量元素个数与求解变量名称个数有误", "出错")
                    Return 0
                Else
                    Num = 0
                    For m = 0 To FormNumber.Math1(MIndex).m - 1
                        For n = 0 To FormNumber.Math1(MIndex).K1.Length \ FormNumber.Math1(MIndex).m - 1
                            A0(Num) = FormNumber.Math1(MIndex).K1(m, n)
                            Num += 1
                        Next
                    Next
                End If
            Else
                Try
                    Dim xx As Double = name1
                    For i = 0 To Index
                        A0(i) = xx
                    Next
                Catch ex As Exception
                    If IsCall = False Then MessageBox.Show("求解变量初始值有误", "出错")
                    Return 0
                End Try
            End If
            ' History is saved only for typed start values, never for "...".
            AddItem(ComboBox_a0)
            ' A start value outside its bounds is not rejected; it is replaced by a random value
            ' from the middle half of its range.
            For i = 0 To Index
                If A0(i) > A_Max(i) Or A0(i) < A_Min(i) Then
                    A0(i) = (A_Max(i) + A_Min(i) + (A_Max(i) - A_Min(i)) * (0.5 - Rand1.NextDouble)) / 2
                End If
            Next
        End If
        LoopSum = NumericUpDown_LoopSum.Value
        LoopSum2 = NumericUpDown_LoopSum2.Value
        Nbird = NumericUpDown_Nbird.Value
        ' Assigning the text converts it, and a failed conversion is reported as a bad tolerance.
        Try
            Error_ = ComboBox_Error.Text
        Catch ex As Exception
            If IsCall = False Then MessageBox.Show("控制误差参数有误", "出错")
            Return 0
        End Try
        AddItem(ComboBox_Error)
        ' With CheckBox_C checked, the objective comes from the external DLL. Expression parsing
        ' and compilation are skipped, and success is returned as soon as the DLL loads.
        If CheckBox_C.Checked = True Then
            If LoadDll(ComboBox_DllPath.Text) = False Then
                If IsCall = False Then MessageBox.Show("Dll接口文件加载失败", "出错")
                Return 0
            End If

            Return True
        End If
        ' Spaces and tabs are removed before "=" is located, so an equation can be turned into a
        ' single residual expression.
        s1 = ComboBox_Express.Text.ToLower.Replace(" ", "").Replace(vbTab, "")
        Index = s1.IndexOf("=")
        If Index <> -1 Then
            If Index = 0 Or Index = s1.Length - 1 Then
                If IsCall = False Then MessageBox.Show("求解表达式有误", "出错")
                Return 0
            End If
            ' Mid is 1-based: Mid(s1,1,Index) is the text before "=", and Mid(s1,Index+2,...) is
            ' the text after it.
            name1 = Mid(s1, 1, Index)
            name2 = Mid(s1, Index + 2, s1.Length - Index - 1)
            ' The longer side goes first and the shorter side is subtracted, in parentheses when
            ' it contains + or -. For example, "y=a0*x0+a1" becomes "a0*x0+a1-y".
            If name1.Length < name2.Length Then
                If name1.IndexOf("+") = -1 And name1.IndexOf("-") = -1 Then
                    s1 = name2 & "-" & name1
                Else
                    s1 = name2 & "-(" & name1 & ")"
                End If
            Else
                If name2.IndexOf("+") = -1 And name2.IndexOf("-") = -1 Then
                    s1 = name1 & "-" & name2
                Else
                    s1 = name1 & "-(" & name2 & ")"
                End If
            End If
        End If
        ' Returns Nothing, which converts to False.
        If s1 = "" Then
            If IsCall = False Then MessageBox.Show("求解表达式有误", "出错")
            Return Nothing
        End If
        ' Normalises the constraints. >= and ≥ become >, <= and ≤ become <, and comments starting
        ' with ' or // are cut to the end of the line. Lines become ";"-separated entries, with
        ' repeated separators collapsed and separators at either end trimmed.
        s2 = RichTextBox_Limit.Text.Replace(" ", "").Replace("[", "(").Replace("]", ")").Replace(">=", ">").Replace("<=", "<")
        xr = New Regex("'.*|//.*")
        s2 = xr.Replace(s2, "")
        s2 = s2.Replace("≥", ">").Replace("≤", "<").Replace(vbCrLf, ";").Replace(vbLf, ";")
        xr = New Regex(";{2,}")
        s2 = xr.Replace(s2, ";")
        If s2.EndsWith(";") Then s2 = Mid(s2, 1, s2.Length - 1)
        If s2.StartsWith(";") Then s2 = Mid(s2, 2, s2.Length - 1)
        ' The odd (derivative) solve types never use the constraint text. When constraints exist,
        ' the type moves to the next even value so the penalty branch below applies them.
        If s2 <> "" AndAlso (SolveType = 1 Or SolveType = 3 Or SolveType = 5 Or SolveType = 7 Or SolveType = 9 Or SolveType = 11) Then SolveType += 1
        If SolveType = 1 Or SolveType = 3 Or SolveType = 5 Or SolveType = 7 Or SolveType = 9 Or SolveType = 11 Then
            Index = aName.Length - 1
            For k = 0 To Index
                ' Diff returns an empty string when symbolic differentiation fails.
                FunDiff(k) = FormNumber.Run_Function.Diff(s1, aName(k), False)
                If FunDiff(k) = "" Then
                    If IsCall = False Then MessageBox.Show("目标表达式在对变量" & aName(k) & "求导数时失败,请检查表达式是否有误", "出错")
                    Return 0
                End If
            Next
        End If
        ' Unknowns first become "#(k)" and known variables "&(i,k)". Later word-boundary matches
        ' therefore cannot hit text already substituted: a name such as a would otherwise match
        ' the a in an earlier a(0). The placeholders become a and x only after all names are done.
        If SolveType = 1 Or SolveType = 3 Or SolveType = 5 Or SolveType = 7 Or SolveType = 9 Or SolveType = 11 Then '求导函数
            For k = 0 To Index
                name1 = "#(" & k.ToString & ")"
                name2 = "\b" & aName(k) & "\b"
                xr = New Regex(name2)
                For k2 = 0 To Index
                    FunDiff(k2) = xr.Replace(FunDiff(k2), name1)
                Next
                s1 = xr.Replace(s1, name1) '完成求解变量名称的替换
            Next
            xIndex = xName.Length - 1 '替换已知变量名称
            For k = 0 To xIndex
                name1 = "&(i," & k.ToString & ")"
                name2 = "\b" & xName(k) & "\b"
                xr = New Regex(name2)
                For k2 = 0 To Index
                    FunDiff(k2) = xr.Replace(FunDiff(k2), name1)
                Next
                s1 = xr.Replace(s1, name1)
            Next
            For k = 0 To Index
                FunDiff(k) = FunDiff(k).Replace("&", "x").Replace("#", "a")
                FunDiff(k) = GetShortFunctionExpress(FunDiff(k))
            Next
            ' The generated Diff takes the data matrix x, the unknowns a, the row i and the
            ' unknown index j, and uses Select Case to return the j-th partial derivative.
            s2 = "Public Function Diff(ByRef x(,) As Double, ByRef a() As Double, ByRef i As Integer,ByRef j As Integer) As Double"
            s2 &= vbCrLf & "Select Case j"
            For k = 0 To Index
                s2 &= vbCrLf & "Case " & k.ToString & vbCrLf & "Return " & FunDiff(k)
            Next
            s2 &= vbCrLf & "End Select" & vbCrLf & "End Function" & vbCrLf
        Else '生成惩罚函数
            If s2 <> "" Then
                Try
                    ' The factor text is converted to a number, and a negative factor is made
                    ' positive so penalty terms only add cost.
                    penalty = ComboBox_Penalt.Text
                    If penalty < 0 Then penalty = -penalty
                Catch ex As Exception
                    If IsCall = False Then MessageBox.Show("惩罚函数因子有误", "出错")
                    Return 0
                End Try
                Limits = s2.Split(";")
                ' Each entry is tested for ">" first, then "<", then "="; an operator at either
                ' end of an entry is rejected.
                For t = 0 To Limits.Length - 1
                    s2 = Limits(t)
                    Num = s2.IndexOf(">")
                    If Num = 0 Or Num = s2.Length - 1 Then
                        If IsCall = False Then MessageBox.Show("限制条件的第" & (t + 1).ToString & "个表达式有误", "出错")
                        Return 0
                    End If
                    If Num = -1 Then
                        Num = s2.IndexOf("<")
                        If Num = 0 Or Num = s2.Length - 1 Then
                            If IsCall = False Then MessageBox.Show("限制条件的第" & (t + 1).ToString & "个表达式有误", "出错")
                            Return 0
                        End If
                        If Num = -1 Then
                            Num = s2.IndexOf("=")
                            If Num = 0 Or Num = s2.Length - 1 Then
                                If IsCall = False Then MessageBox.Show("限制条件的第" & (t + 1).ToString & "个表达式有误", "出错")
                                Return 0
                            End If
                            ' An equality, or an entry with no operator, is penalised as its
                            ' squared difference, which is zero only when both sides agree.
                            If Num <> -1 Then
                                name1 = Mid(s2, 1, Num)
                                name2 = Mid(s2, Num + 2, s2.Length - Num - 1)
                                s2 = name1 & "-(" & name2 & ")"
                            End If
                            s1 = penalty.ToString & "*(" & s2 & ")^2+" & s1
                        Else
                            ' For lhs<rhs the term is Max(lhs-(rhs),0)^2, which is nonzero only
                            ' when the constraint is violated. With factor 100, "a0<5" prepends
                            ' "100*Max(a0-(5),0)^2+".
                            name1 = Mid(s2, 1, Num)
                            name2 = Mid(s2, Num + 2, s2.Length - Num - 1)
                            s2 = "Max(" & name1 & "-(" & name2 & "),0)"
                            s1 = penalty.ToString & "*" & s2 & "^2+" & s1
                        End If
                    Else
                        ' For lhs>rhs the sides swap: "a0>1" gives Max(1-(a0),0), which is
                        ' positive only when a0 is below 1.
                        name1 = Mid(s2, 1, Num)
                        name2 = Mid(s2, Num + 2, s2.Length - Num - 1)
                        s2 = "Max(" & name2 & "-(" & name1 & "),0)"
                        s1 = penalty.ToString & "*" & s2 & "^2+" & s1
                    End If
                Next
                ' Prepending before a residual that starts with "-" leaves "+-", which is reduced
                ' to "-".
                s1 = s1.Replace("+-", "-")
            End If
            ' Applies the same placeholder substitution as the derivative branch, to the objective
            ' only.
            Index = aName.Length - 1
            For k = 0 To Index
                name1 = "#(" & k.ToString & ")"
                name2 = "\b" & aName(k) & "\b"
                xr = New Regex(name2)
                s1 = xr.Replace(s1, name1) '完成求解变量名称的替换
            Next

            xIndex = xName.Length - 1
            For k = 0 To xIndex
                name1 = "&(i," & k.ToString & ")"
                name2 = "\b" & xName(k) & "\b"
                xr = New Regex(name2)
                s1 = xr.Replace(s1, name1)
            Next
            ' An empty Diff is still emitted, so the generated source declares Diff in both
            ' branches.
            s2 = "Public Sub Diff()" & vbCrLf & "End Sub" & vbCrLf
        End If
        s1 = s1.Replace("&", "x").Replace("#", "a")
        s1 = GetShortFunctionExpress(s1)
        ' Fun returns the residual, plus any penalty terms, for data row i. The empty Sub Main and
        ' the Max helper called by the penalty terms are emitted alongside it.
        s2 &= "Public Function Fun(ByRef x(,) As Double, ByRef a() As Double,ByRef i As Integer) As Double"
        s2 &= vbCrLf & "Return " & s1 & vbCrLf & "End Function" & vbCrLf & "Sub Main()" & vbCrLf & "End Sub"
        s2 &= vbCrLf & "Public Function Max(ByRef a As Double, ByRef b As Double) As Double"
        s2 &= vbCrLf & "If a > b Then"
        s2 &= vbCrLf & "Return a"
        s2 &= vbCrLf & "Else"
        s2 &= vbCrLf & "Return b"
        s2 &= vbCrLf & "End If"
        s2 &= vbCrLf & "End Function"
        ' User code from the code box is appended after removing apostrophe comments, spaces at
        ' line starts and ends, and runs of two or more line feeds.
        name1 = RichTextBox_Code.Text
        xr = New Regex("'.*| +(?=\n)|(?<=\n) +")
        name1 = xr.Replace(name1, "")
        xr = New Regex("\n{2,}")
        name1 = xr.Replace(name1, vbCrLf)
        s2 &= vbCrLf & name1

        ' CreatDll compiles the assembled source; the expression is saved to history only if
        ' compilation succeeds.
        If CreatDll(s2) = False Then
            If IsCall = False Then MessageBox.Show("请检查目标表达式是否有误", "出错")
            Return 0
        End If
        AddItem(ComboBox_Express)
        Return True
    End Function
#End Region

#Region "历史记录函数"
    ''' <summary>
    ''' The comparison ignores case and spaces, and a match leaves the items and the selection
    ''' unchanged. Otherwise Index equals Items.Count after the loop, so the text is appended and
    ''' then selected.
    ''' </summary>
    Private Sub AddItem(ByRef obj As ComboBox)
        Dim s1 As String = obj.Text.ToLower.Replace(" ", "")
        Dim Index As Integer = 0
        For Each i In obj.Items
            If CStr(i).ToLower.Replace(" ", "") = s1 Then
                Return
            End If
            Index += 1
        Next
        obj.Items.Insert(Index, obj.Text)
        obj.SelectedIndex = Index
    End Sub
#End Region

#Region "通用函数"
#Region "导出"
    ''' <summary>
    ''' Refuses to run while IsData is False, which Initialization sets. Otherwise it writes the
    ''' fitted A0 as a 1×n row matrix under the typed name.
    ''' </summary>
    Private Sub Button_Export_Click(sender As Object, e As EventArgs) Handles Button_Export.Click
        Dim s As String
        If IsData Then
            s = InputBoxStr("输入拟合后导出的变量名称", "导出", "a0", Label1.Font).ToLower.Replace(" ", "")
            If s = "" Then Return
            If FormNumber.NameIsApply(s) = False Then MessageBox.Show("此名称有误", "出错") : Return '检查名称有效性
            Dim myIndex = FormNumber.MathIndex(s)
            ReDim FormNumber.Math1(myIndex).K1(0, A0.Length - 1)
            FormNumber.Math1(myIndex).m = 1
            For i = 0 To A0.Length - 1
                FormNumber.Math1(myIndex).K1(0, i) = A0(i)
            Next
            ' Pointing the start-value box at the exported matrix makes the next Initialization
            ' start from the fitted values.
            ComboBox_a0.Text = s
            AddItem(ComboBox_a0)
        Else
            MessageBox.Show("请先重新计算", "出错")
        End If
    End Sub
#End Region
#End Region

#Region "拟合函数的函数"
    ''' <summary>
    ''' Adds up a per-row cost for the unknowns a. A Dll_h of 0 selects the compiled expression; any
    ''' other value selects the loaded DLL functions.
    ''' </summary>
    Private Function Fun_Equation(ByRef a() As Double) As Object
        Dim re As Double = 0
        Dim j As Integer
        If Dll_h = 0 Then
            Asm_Equation(0) = a
            ' Covers rows 0 to JackM inclusive. Each row's Fun value and its index go through
            ' Asm_CostFun before they are summed.
            For j = 0 To JackM
                Asm_Equation(1) = j
                Dim f As Double = Asm_Fun.Invoke(Nothing, Asm_Equation)
                Asm_CostParamters(0) = f
                Asm_CostParamters(1) = j
                re += Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
            Next
        Else
            Asm_Paramter(0) = a
            ' With a second DLL function, each row value is squared, passed through the cost and
            ' scaled by penalty; this loop stops at JackM-1.
            If Dll_IsFun2 Then
                For j = 0 To JackM - 1
                    Asm_Paramter(1) = j
                    Dim f As Double = DllFun.DynamicInvoke(Asm_Paramter) ^ 2
                    Asm_CostParamters(0) = f
                    Asm_CostParamters(1) = j
                    f = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
                    re += f * penalty
                Next
                ' After the loop j equals JackM, so the second function's value is costed with
                ' that index and added without the penalty factor.
                Asm_DiffParamters(0) = a
                Dim f1 As Double = DLLFun2.DynamicInvoke(Asm_DiffParamters)
                Asm_CostParamters(0) = f1
                Asm_CostParamters(1) = j
                f1 = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
                re += f1
            Else
                For j = 0 To JackM
                    Asm_Paramter(1) = j
                    Dim f As Double = DllFun.DynamicInvoke(Asm_Paramter)
                    Asm_CostParamters(0) = f
                    Asm_CostParamters(1) = j
                    f = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
                    re += f
                Next
            End If
        End If
        Return re
    End Function
#End Region

End Class
