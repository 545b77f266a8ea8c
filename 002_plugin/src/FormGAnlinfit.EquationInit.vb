' Reads the fit settings from the form's controls into the form's fields before a solve. It
' returns False at the first bad input, with a message box unless IsCall is set. First the
' variable names are parsed and checked. Then the upper, lower and starting values are read, each
' either as a number or as a matrix named in FormNumber, and spread over the variables. With
' CheckBox_C checked, an equation count is read and a Dll is loaded. Otherwise the constraint
' lines, and in one mode an objective, are rewritten over a(i), turned into squared penalty terms
' and compiled by CreatDll as a VB function Fun(a, j).
Imports System.Text.RegularExpressions

Partial Public Class FormGAnlinfit
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Steps run in a fixed order: the name count N sets the size of A0, A_Max and A_Min, and
    ''' penalty must be parsed before any constraint term is built, because its text is written into
    ''' each term.
    ''' </summary>
    Private Function Initialization2() As Boolean
        IsData = False
        MMax = NumericUpDown_MMax.Value
        IsMathSolve = ComboBox_SolveE.SelectedIndex

        ' Seeded from the tick count, so random starting points differ from run to run.
        Dim rd As New Random(System.Environment.TickCount)

        ' The square brackets are replaced in the control's own text, so the user sees the
        ' rewritten form.
        ComboBox_Express.Text = ComboBox_Express.Text.Replace("[", "(").Replace("]", ")")

        SolveType = ComboBox_SolveType.SelectedIndex '求解类型

        Dim SolveName(0) As String
        Dim Temp(0) As String
        Dim TempName(0) As String
        Dim Tstr As String
        Dim Temps As String

        Dim MyRegex As System.Text.RegularExpressions.Regex
        Dim N As Integer

        Temps = ComboBox_a_Name.Text.Replace(" ", "")
        If CheckBox_C.Checked = True Then
            ' Matches the digits inside parentheses after an identifier, for example "a(5)" gives
            ' 5. That input yields the generated names a0 to a4 instead of a list of names.
            MyRegex = New System.Text.RegularExpressions.Regex("(?<=[a-z][a-z_\d]*\()\d+(?=\))", RegexOptions.IgnoreCase)
            If MyRegex.IsMatch(Temps) = True Then
                N = CInt(MyRegex.Match(Temps).Value) - 1
                ' "a(0)" would give N = -1, so N is clamped to keep at least one variable.
                If N < 0 Then N = 0
                ReDim SolveName(N)
                For i = 0 To N
                    SolveName(i) = "a" & i.ToString
                Next
            Else
                SolveName = Temps.Split(",")
                N = SolveName.Length - 1
            End If
        Else
            SolveName = Temps.Split(",")
            N = SolveName.Length - 1
        End If
        ' Each name must pass FormNumber.NameIsApply and differ from every later one; the pairwise
        ' check compares K with each J above it, so each pair is tested once.
        For K = 0 To N
            If FormNumber.NameIsApply(SolveName(K)) = False Then
                If IsCall = False Then MessageBox.Show("求解变量名称中的第" & (K + 1).ToString & "个名称有误", "出错")
                Return False
            End If
            For J = K + 1 To N
                If SolveName(K) = SolveName(J) Then
                    If IsCall = False Then MessageBox.Show("求解变量名称中的第" & (K + 1).ToString & "个名称与第" & (J + 1).ToString & "个名称重复", "出错")
                    Return False
                End If
            Next
        Next

        AddItem(ComboBox_a_Name)

        ' All three arrays share the upper bound N, one slot per variable; later loops rely on
        ' this equal length.
        ReDim A0(N), A_Max(N), A_Min(N)

        Temps = ComboBox_a_Max.Text.Replace(" ", "").ToLower
        Dim Idx, TempIdx As Integer, TempValue As Double

        ' GetMathIndex returns -1 when the text names no matrix, and the text is then parsed as
        ' one number for every variable.
        Idx = FormNumber.GetMathIndex(Temps)

        If Idx = -1 Then
            Try
                TempValue = CDbl(Temps)
            Catch ex As Exception
                If IsCall = False Then MessageBox.Show("求解变量最大值有误", "出错")
                Return False
            End Try
            For TempIdx = 0 To N
                A_Max(TempIdx) = TempValue
            Next
        Else
            ' A 1-element matrix acts as a scalar. Any other matrix must hold exactly N+1
            ' elements, read row by row; a 2x2 matrix fills slots 0 to 3 in the order (0,0),
            ' (0,1), (1,0), (1,1).
            If FormNumber.Math1(Idx).K1.Length = 1 Then
                TempValue = FormNumber.Math1(Idx).K1(0, 0)
                For TempIdx = 0 To N
                    A_Max(TempIdx) = TempValue
                Next
            Else
                If FormNumber.Math1(Idx).K1.Length <> N + 1 Then
                    If IsCall = False Then MessageBox.Show("求解变量最大值矩阵变量元素个数与求解变量名称个数有误", "出错")
                    Return False
                End If
                TempIdx = 0
                For i = 0 To FormNumber.Math1(Idx).m - 1
                    ' The column count is derived as the element count divided by m, the row
                    ' count.
                    For k = 0 To (FormNumber.Math1(Idx).K1.Length \ FormNumber.Math1(Idx).m) - 1
                        A_Max(TempIdx) = FormNumber.Math1(Idx).K1(i, k)
                        TempIdx += 1
                    Next
                Next
            End If
        End If

        AddItem(ComboBox_a_Max)

        ' The lower bound is parsed by the same rules as the upper bound.
        Temps = ComboBox_aMin.Text.Replace(" ", "").ToLower
        Idx = FormNumber.GetMathIndex(Temps)

        If Idx = -1 Then
            Try
                TempValue = CDbl(Temps)
            Catch ex As Exception
                If IsCall = False Then MessageBox.Show("求解变量最小值有误", "出错")
                Return False
            End Try
            For TempIdx = 0 To N
                A_Min(TempIdx) = TempValue
            Next
        Else
            If FormNumber.Math1(Idx).K1.Length = 1 Then
                TempValue = FormNumber.Math1(Idx).K1(0, 0)
                For TempIdx = 0 To N
                    A_Min(TempIdx) = TempValue
                Next
            Else
                If FormNumber.Math1(Idx).K1.Length <> N + 1 Then
                    If IsCall = False Then MessageBox.Show("求解变量最小值矩阵变量元素个数与求解变量名称个数有误", "出错")
                    Return False
                End If
                TempIdx = 0
                For i = 0 To FormNumber.Math1(Idx).m - 1
                    For k = 0 To (FormNumber.Math1(Idx).K1.Length \ FormNumber.Math1(Idx).m) - 1
                        A_Min(TempIdx) = FormNumber.Math1(Idx).K1(i, k)
                        TempIdx += 1
                    Next
                Next
            End If
        End If

        AddItem(ComboBox_aMin)

        ' Swapped bounds are repaired silently, so each later step can assume A_Min(i) <=
        ' A_Max(i).
        For i = 0 To N
            If A_Min(i) > A_Max(i) Then
                TempValue = A_Min(i)
                A_Min(i) = A_Max(i)
                A_Max(i) = TempValue
            End If
        Next

        Temps = ComboBox_a0.Text.Replace(" ", "").ToLower
        ' "..." asks for random starting values.
        If Temps = "..." Then
            For i = 0 To N
                ' The result equals the midpoint plus (max-min)*(0.5-r)/2 with r in [0,1), so it
                ' falls in the middle half of the range. With min 0, max 10 and r 0.25, it gives
                ' (10 + 2.5)/2 = 6.25.
                A0(i) = (A_Max(i) + A_Min(i) + (A_Max(i) - A_Min(i)) * (0.5 - rd.NextDouble)) / 2
            Next
        Else
            Idx = FormNumber.GetMathIndex(Temps)
            If Idx = -1 Then
                Try
                    TempValue = CDbl(Temps)
                Catch ex As Exception
                    If IsCall = False Then MessageBox.Show("求解变量初始值有误", "出错")
                    Return False
                End Try
                For TempIdx = 0 To N
                    A0(TempIdx) = TempValue
                Next
            Else
                If FormNumber.Math1(Idx).K1.Length = 1 Then
                    TempValue = FormNumber.Math1(Idx).K1(0, 0)
                    For TempIdx = 0 To N
                        A0(TempIdx) = TempValue
                    Next
                Else
                    If FormNumber.Math1(Idx).K1.Length <> N + 1 Then
                        If IsCall = False Then MessageBox.Show("求解变量初始值矩阵变量元素个数与求解变量名称个数有误", "出错")
                        Return False
                    End If
                    TempIdx = 0
                    For i = 0 To FormNumber.Math1(Idx).m - 1
                        For k = 0 To (FormNumber.Math1(Idx).K1.Length \ FormNumber.Math1(Idx).m) - 1
                            A0(TempIdx) = FormNumber.Math1(Idx).K1(i, k)
                            TempIdx += 1
                        Next
                    Next
                End If
            End If

            AddItem(ComboBox_a0)

            ' Given start values that fall outside their bounds are replaced by the same random
            ' middle-half value.
            For i = 0 To N
                If A0(i) > A_Max(i) Or A0(i) < A_Min(i) Then A0(i) = (A_Max(i) + A_Min(i) + (A_Max(i) - A_Min(i)) * (0.5 - rd.NextDouble)) / 2
            Next
        End If

        LoopSum = NumericUpDown_LoopSum.Value
        LoopSum2 = NumericUpDown_LoopSum2.Value
        Nbird = NumericUpDown_Nbird.Value

        Try
            Error_ = CDbl(ComboBox_Error.Text)
        Catch ex As Exception
            If IsCall = False Then MessageBox.Show("控制误差参数有误", "出错")
            Return False
        End Try

        Try
            penalty = CDbl(ComboBox_Penalt.Text)
        Catch ex As Exception
            If IsCall = False Then MessageBox.Show("惩罚函数因子有误", "出错")
            Return False
        End Try

        Dim K1 As Integer

        AddItem(ComboBox_Error)
        If CheckBox_C.Checked = True Then
            Try
                ' With CheckBox_C checked, the constraint box holds a count, not expressions, and
                ' it must be a whole number of at least 1.
                JackM = CInt(RichTextBox_Limit.Text)
                If JackM < 1 Then
                    If IsCall = False Then MessageBox.Show("请在【限制条件】里输入等式个数不能小于1", "出错")
                    Return False
                End If
            Catch ex As Exception
                If IsCall = False Then MessageBox.Show("请在【限制条件】里输入等式个数", "出错")
                Return False
            End Try

            ' With problem type index 1 the count is lowered by one, the same as the last-index
            ' meaning of JackM in the other branch.
            If ComboBox_SolveProblem.SelectedIndex = 1 Then
                JackM -= 1
            End If


            '加载接口Dll文件/
            If LoadDll(ComboBox_DllPath.Text) = False Then
                If IsCall = False Then MessageBox.Show("Dll接口文件加载失败", "出错")
                Return False
            End If

            ' Type index 1 forces penalty to 1. Any other type replaces a negative penalty with
            ' 1000.
            If ComboBox_SolveProblem.SelectedIndex = 1 Then
                penalty = 1
            ElseIf penalty < 0 Then
                penalty = 1000.0#
            End If
        Else
            ' "[" and "]" become parentheses, and ">=" and "<=" become ">" and "<", so each
            ' constraint can later be split on one operator character.
            Dim str_Limit As String = RichTextBox_Limit.Text.Replace(" ", "").Replace("[", "(").Replace("]", ")").Replace(">=", ">").Replace("<=", "<")
            ' Drops everything from a ' or // to the end of the line.
            MyRegex = New System.Text.RegularExpressions.Regex("'.*|//.*")
            str_Limit = MyRegex.Replace(str_Limit, "")
            ' Newlines become ";" so each line becomes one constraint.
            str_Limit = str_Limit.Replace("≥", ">").Replace("≤", "<").Replace(vbCrLf, ";").Replace(vbLf, ";") '去掉注释，将空格去掉，并将换行符转化为“;”符号
            MyRegex = New System.Text.RegularExpressions.Regex(";{2,}")
            str_Limit = MyRegex.Replace(str_Limit, ";") '将";;"替换为";"
            ' Trims one leading or trailing ";" so Split gives no empty first or last entry.
            If str_Limit.EndsWith(";") = True Then str_Limit = Mid(str_Limit, 1, str_Limit.Length - 1)
            If str_Limit.StartsWith(";") = True Then str_Limit = Mid(str_Limit, 2, str_Limit.Length - 1)

            Dim Express As String
            ' An objective expression is used only with problem type index 2; for other types it
            ' stays empty.
            If ComboBox_SolveProblem.SelectedIndex = 2 Then
                Express = ComboBox_Express.Text.Replace(" ", "").Replace("[", "(").Replace("]", ")")
            Else
                Express = ""
            End If

            ' Each name is matched as a whole word, ignoring case, and replaced by "#(i)" rather
            ' than "a(i)". The "#" keeps a later name such as "a" from matching text already
            ' replaced.
            For i = 0 To SolveName.Length - 1
                Tstr = "\b" & SolveName(i) & "\b"
                MyRegex = New System.Text.RegularExpressions.Regex(Tstr, RegexOptions.IgnoreCase)
                Tstr = "#(" & i.ToString & ")"
                str_Limit = MyRegex.Replace(str_Limit, Tstr)
                Express = MyRegex.Replace(Express, Tstr)
            Next
            ' The objective keeps its "#" until its case is appended.
            str_Limit = str_Limit.Replace("#", "a")

            ' JackM ends as the index of the last constraint, or -1 when there is none, so the
            ' loops below run JackM+1 times.
            If str_Limit = "" Then
                JackM = -1
            Else
                Temp = str_Limit.Split(";")
                JackM = Temp.Length - 1
            End If


            ' Builds VB source for Fun, which returns the term for constraint j from the variable
            ' vector a.
            str_Limit = "Public Function Fun(ByRef a() As Double, ByRef j As Integer) As Double"
            str_Limit = str_Limit & vbCrLf & "Select Case j" & vbCrLf
            ' Even solve types 2 to 12 turn each inequality into an equality with its own slack
            ' variable, appended after the real variables.
            If SolveType = 2 Or SolveType = 4 Or SolveType = 6 Or SolveType = 8 Or SolveType = 10 Or SolveType = 12 Then
                VarNumber = A0.Length
                For i = 0 To JackM
                    K1 = Temp(i).IndexOf(">")
                    ' An operator in the first or last position leaves one side empty, so the
                    ' constraint is rejected.
                    If K1 = 0 Or K1 = Temp(i).Length - 1 Then
                        If IsCall = False Then MessageBox.Show("限制条件的第" & (i + 1).ToString & "个表达式有误", "出错")
                        Return False
                    End If
                    If K1 <> -1 Then
                        ' Mid is 1-based. For "x>3", K1 is 1, so Tstr is "x" and Temps is "3".
                        Tstr = Mid(Temp(i), 1, K1)
                        Temps = Mid(Temp(i), K1 + 2, Temp(i).Length - K1 - 1)
                        ' "lhs>rhs" becomes penalty*(lhs-(rhs)-a(k))^2, so the term is zero when
                        ' the slack a(k) equals lhs-rhs.
                        Temp(i) = penalty.ToString & "*(" & Tstr & "-(" & Temps & ")-a(" & VarNumber.ToString & "))^2"
                        VarNumber += 1
                    Else
                        K1 = Temp(i).IndexOf("<")
                        If K1 = 0 Or K1 = Temp(i).Length - 1 Then
                            If IsCall = False Then MessageBox.Show("限制条件的第" & (i + 1).ToString & "个表达式有误", "出错")
                            Return False
                        End If
                        If K1 <> -1 Then
                            Tstr = Mid(Temp(i), 1, K1)
                            Temps = Mid(Temp(i), K1 + 2, Temp(i).Length - K1 - 1)
                            ' For "<" the sides are reversed, so the slack equals rhs-lhs.
                            Temp(i) = penalty.ToString & "*(" & Temps & "-(" & Tstr & ")-a(" & VarNumber.ToString & "))^2"
                            VarNumber += 1
                        Else
                            K1 = Temp(i).IndexOf("=")
                            If K1 = 0 Or K1 = Temp(i).Length - 1 Then
                                If IsCall = False Then MessageBox.Show("限制条件的第" & (i + 1).ToString & "个表达式有误", "出错")
                                Return False
                            End If
                            If K1 <> -1 Then
                                Tstr = Mid(Temp(i), 1, K1)
                                Temps = Mid(Temp(i), K1 + 2, Temp(i).Length - K1 - 1)
                                ' "lhs=rhs" becomes rhs-(lhs). A line without an operator is taken
                                ' as an expression that should equal zero.
                                Temp(i) = Temps & "-(" & Tstr & ")"
                            End If
                            Temp(i) = "(" & Temp(i) & ")^2"
                            ' Equality terms are multiplied by penalty only for problem type index
                            ' 2; for the other types they are returned unweighted.
                            If ComboBox_SolveProblem.SelectedIndex = 2 Then
                                Temp(i) = penalty.ToString & "*" & Temp(i)
                            End If
                        End If
                    End If

                    str_Limit = str_Limit & "Case " & i.ToString
                    str_Limit = str_Limit & vbCrLf & "Return " & GetShortFunctionExpress(Temp(i))
                    str_Limit = str_Limit & vbCrLf
                Next
                ' VarNumber has counted one slot past the last slack variable. The arrays are
                ' grown to hold the slacks, each with upper bound 1000 and a lower bound left at
                ' zero by ReDim Preserve. VarNumber is then reset to the real variable count. With
                ' 2 variables and 2 inequalities, the arrays grow to indices 0 to 3.
                If VarNumber > A0.Length Then
                    K1 = A0.Length
                    VarNumber -= 1
                    ReDim Preserve A0(VarNumber), A_Max(VarNumber), A_Min(VarNumber)
                    For i = K1 To VarNumber
                        A_Max(i) = 1000.0#
                    Next
                    VarNumber = K1
                End If
                ' The objective becomes the Case Else branch, and JackM counts it as one more
                ' case.
                If ComboBox_SolveProblem.SelectedIndex = 2 Then
                    Express = Express.Replace("#", "a")
                    JackM += 1
                    str_Limit = str_Limit & " Case else" & vbCrLf & "Return " & GetShortFunctionExpress(Express) & vbCrLf
                End If
                str_Limit = str_Limit & "End Select" & vbCrLf & "End Function"
            Else
                VarNumber = A0.Length
                For i = 0 To JackM
                    K1 = Temp(i).IndexOf(">")
                    If K1 = 0 Or K1 = Temp(i).Length - 1 Then
                        If IsCall = False Then MessageBox.Show("限制条件的第" & (i + 1).ToString & "个表达式有误", "出错")
                        Return False
                    End If
                    If K1 <> -1 Then
                        Tstr = Mid(Temp(i), 1, K1)
                        Temps = Mid(Temp(i), K1 + 2, Temp(i).Length - K1 - 1)
                        ' For the other solve types, inequalities are penalties that are nonzero
                        ' only when violated. "lhs>rhs" adds penalty*(rhs-lhs)^2 only when lhs <
                        ' rhs.
                        Temp(i) = penalty.ToString & "*Max(" & Temps & "-(" & Tstr & "),0)^2"
                    Else
                        K1 = Temp(i).IndexOf("<")
                        If K1 = 0 Or K1 = Temp(i).Length - 1 Then
                            If IsCall = False Then MessageBox.Show("限制条件的第" & (i + 1).ToString & "个表达式有误", "出错")
                            Return False
                        End If
                        If K1 <> -1 Then
                            Tstr = Mid(Temp(i), 1, K1)
                            Temps = Mid(Temp(i), K1 + 2, Temp(i).Length - K1 - 1)
                            Temp(i) = penalty.ToString & "*Max(" & Tstr & "-(" & Temps & "),0)^2"
                            VarNumber += 1
                        Else
                            K1 = Temp(i).IndexOf("=")
                            If K1 = 0 Or K1 = Temp(i).Length - 1 Then
                                If IsCall = False Then MessageBox.Show("限制条件的第" & (i + 1).ToString & "个表达式有误", "出错")
                                Return False
                            End If
                            If K1 <> -1 Then
                                Tstr = Mid(Temp(i), 1, K1)
                                Temps = Mid(Temp(i), K1 + 2, Temp(i).Length - K1 - 1)
                                Temp(i) = Temps & "-(" & Tstr & ")"
                            End If
                            Temp(i) = "(" & Temp(i) & ")^2"
                            If ComboBox_SolveProblem.SelectedIndex = 2 Then
                                Temp(i) = penalty.ToString & "*" & Temp(i)
                            End If
                        End If
                    End If

                    str_Limit = str_Limit & "Case " & i.ToString
                    str_Limit = str_Limit & vbCrLf & "Return " & GetShortFunctionExpress(Temp(i))
                    str_Limit = str_Limit & vbCrLf
                Next
                ' For these solve types, VarNumber is the real variable count, since no slack
                ' variables are added.
                VarNumber = A0.Length
                If ComboBox_SolveProblem.SelectedIndex = 2 Then
                    Express = Express.Replace("#", "a")
                    JackM += 1
                    str_Limit = str_Limit & " Case else" & vbCrLf & "Return " & GetShortFunctionExpress(Express) & vbCrLf
                End If
                str_Limit = str_Limit & "End Select" & vbCrLf & "End Function"
                ' The generated terms call Max, so a Max function is added to the source so that
                ' it can compile.
                str_Limit = str_Limit & vbCrLf & "Public Function Max(ByRef a As Double, ByRef b As Double) As Double"
                str_Limit = str_Limit & vbCrLf & "If a > b Then"
                str_Limit = str_Limit & vbCrLf & "Return a"
                str_Limit = str_Limit & vbCrLf & "Else"
                str_Limit = str_Limit & vbCrLf & "Return b"
                str_Limit = str_Limit & vbCrLf & "End If"
                str_Limit = str_Limit & vbCrLf & "End Function"
            End If

            Tstr = RichTextBox_Code.Text
            ' Strips ' comments and spaces at the start and end of each line from the user code,
            ' then collapses runs of newlines.
            MyRegex = New System.Text.RegularExpressions.Regex("'.*| +(?=\n)|(?<=\n) +")
            Tstr = MyRegex.Replace(Tstr, "")
            MyRegex = New System.Text.RegularExpressions.Regex("\n{2,}")
            Tstr = MyRegex.Replace(Tstr, vbCrLf)
            ' The user code is appended after Fun, followed by an empty Sub Main.
            str_Limit = str_Limit & vbCrLf & Tstr & vbCrLf & "Sub Main()" & vbCrLf & "End Sub"

            '创建表达式接口程序集/
            If CreatDll(str_Limit) = False Then
                If IsCall = False Then MessageBox.Show("请检查求解表达式是否有误", "出错")
                Return False
            End If
        End If


        ' Reached only when every input has parsed and any Dll step has succeeded.
        Return True
    End Function

    ''' <summary>
    ''' Returns the larger of two doubles. On a tie it returns b, which holds the same value.
    ''' </summary>
    Public Function Max(ByRef a As Double, ByRef b As Double) As Double
        If a > b Then
            Return a
        Else
            Return b
        End If
    End Function
End Class
