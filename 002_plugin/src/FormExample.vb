''' <summary>
''' Builds a random test problem for an optimisation solver and its known feasible solution. It
''' validates the requested variable counts and bounds, then draws a random value for each variable.
''' It builds an objective and constraints from those values with CreateExpress, which uses
''' AppendConst for signed coefficients. Each constraint's right-hand side is the expression's value
''' at that point, so the drawn point always satisfies it. One Random, seeded from TickCount, is
''' passed to every helper, so the order of calls decides which numbers come out. The problem text
''' and the solution are written into vMain, then the form closes.
''' </summary>
Public Class FormExample
    ''' <summary>
    ''' Receives the generated text in Button_OK_Click; it must be assigned before OK is clicked.
    ''' </summary>
    Public vMain As FormProg

    Private Sub NumericUpDown_intNum_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_intNum.ValueChanged
        UpdateText()
    End Sub

    Private Sub NumericUpDown_floatNum_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_floatNum.ValueChanged
        UpdateText()
    End Sub

    Private Sub UpdateText()
        ' Bounds only matter when there is at least one integer or float variable; with only
        ' binary variables both boxes are disabled. The > 0.1 test on whole-number counts is just
        ' a non-zero check.
        TextBox_max.Enabled = Convert.ToDouble(NumericUpDown_floatNum.Value) > 0.1 Or Convert.ToDouble(NumericUpDown_intNum.Value) > 0.1
        TextBox_min.Enabled = TextBox_max.Enabled
    End Sub

    ''' <summary>
    ''' Returns 0 when the text will not parse, 1 when no bound is given (box disabled or blank once
    ''' spaces are removed), and 2 when v holds the parsed bound; for example " 1 2 " becomes "12"
    ''' and returns 2.
    ''' </summary>
    Private Function GetData(ByRef r As TextBox, ByRef v As Double) As Byte
        If r.Enabled = False Then Return 1

        Dim t As String = r.Text.Replace(" ", "")
        If t = "" Then Return 1

        If Double.TryParse(t, v) Then
            Return 2
        End If
        Return 0
    End Function

    Private Sub Button_OK_Click(sender As Object, e As EventArgs) Handles Button_OK.Click
        Dim n01 As Integer = Convert.ToInt32(NumericUpDown_01Num.Value)
        Dim nInt As Integer = Convert.ToInt32(NumericUpDown_intNum.Value)
        Dim nFloat As Integer = Convert.ToInt32(NumericUpDown_floatNum.Value)
        Dim nTotal As Integer = n01 + nInt + nFloat
        If nTotal = 0 Then
            MessageBox.Show("变量个数不能为0")
            Return
        End If

        Dim ncon As Integer = Convert.ToInt32(NumericUpDown_constraintNum.Value)
        ' A problem needs either an objective or at least one constraint.
        If CheckBox_maxExpress.Checked = False And ncon = 0 Then
            MessageBox.Show("当前没有设置最大化目标或约束")
            Return
        End If

        Dim up As Double
        Dim low As Double
        Dim r1 As Byte = GetData(TextBox_max, up)
        Dim r2 As Byte = GetData(TextBox_min, low)
        If r1 = 0 Then
            MessageBox.Show("变量最大值有误")
            Return
        End If
        If r2 = 0 Then
            MessageBox.Show("变量最小值有误")
            Return
        End If
        ' Fills in missing bounds. With only a maximum, up = 10 gives low = -500 and up = -2 gives
        ' low = -1000. With only a minimum, low = 0 gives up = 500 and low = 5 gives up = 2500.
        ' With neither, the range is [-500, 500].
        If r1 = 2 And r2 = 2 Then
            If up < low Then
                MessageBox.Show("变量最大值小值有误")
                Return
            End If
        ElseIf r1 = 2 Then
            If up > -1 Then
                low = -500
            Else
                low = up * 500S
            End If
        ElseIf r2 = 2 Then
            If low < 1 Then
                up = 500S
            Else
                up = low * 500S
            End If
        Else
            up = 500S
            low = -500S
        End If

        Dim cd As New System.Text.StringBuilder
        ' Variables are stored as integers, then binaries, then floats, and named x1..xN in that
        ' order. The section lists below rely on that order, so they are written before any
        ' RandVar shuffle.
        Dim vd(nTotal - 1) As ModuleLineProg.LineProgVar
        Dim rand As New Random(System.Environment.TickCount)
        Dim nt As Integer = 0

        If nInt <> 0 Then
            For i As Integer = 0 To nInt - 1
                vd(nt) = New ModuleLineProg.LineProgVar(False)
                vd(nt).type = ModuleLineProg.LineProgVar_E.Integer_E
                ' Uniform in [low, up], then rounded to a whole number.
                vd(nt).value = Math.Round(rand.NextDouble() * (up - low) + low)
                vd(nt).name = "x" + (nt + 1).ToString()
                nt += 1
            Next
        End If

        If n01 <> 0 Then
            For i As Integer = 0 To n01 - 1
                vd(nt) = New ModuleLineProg.LineProgVar(False)
                vd(nt).type = ModuleLineProg.LineProgVar_E.Binary_E
                ' Rounding a value in [0, 1) yields 0 or 1.
                vd(nt).value = Math.Round(rand.NextDouble())
                vd(nt).name = "x" + (nt + 1).ToString()
                nt += 1
            Next
        End If

        If nFloat <> 0 Then
            For i As Integer = 0 To nFloat - 1
                vd(nt) = New ModuleLineProg.LineProgVar(False)
                vd(nt).type = ModuleLineProg.LineProgVar_E.Float_E
                ' Keeps two decimals, e.g. 12.3456 becomes 12.35.
                vd(nt).value = Math.Round((rand.NextDouble() * (up - low) + low) * 100S) / 100S
                vd(nt).name = "x" + (nt + 1).ToString()
                nt += 1
            Next
        End If

        Dim isMaxL As Boolean = False
        Dim n As Double = rand.NextDouble()
        ' When true the objective is linear, and the constraint loop then makes every constraint
        ' linear too.
        If CheckBox_maxExpress.Checked AndAlso rand.NextDouble > 0.5 Then
            isMaxL = True
        End If

        Dim dir As New System.Text.StringBuilder
        If CheckBox_maxExpress.Checked Then
            ' The objective uses every variable. Its value at the feasible point is reported as a
            ' lower bound on the maximum, because any feasible point's value is at least that low.
            Dim kv As KeyValuePair(Of String, Double) = CreateExpress(vd, rand, 0, vd.Length - 1, isMaxL)
            cd.AppendLine("[MaxExpress]:")
            cd.AppendLine(kv.Key)
            dir.AppendLine("最大值 ≥ " + kv.Value.ToString())
        End If

        dir.AppendLine("可行解:")
        For Each p As ModuleLineProg.LineProgVar In vd
            dir.AppendLine(p.name + " = " + p.value.ToString)
        Next

        ' Restarts the walk over vd so each section lists its names in generation order.
        nt = 0
        If nInt <> 0 Then
            cd.AppendLine("[IntegerVariable]:")
            For i As Integer = 1 To nInt
                If i <> 1 Then
                    cd.Append(", ")
                End If
                cd.Append(vd(nt).name)
                nt += 1
            Next
            cd.AppendLine("")
        End If

        If n01 <> 0 Then
            cd.AppendLine("[BinaryVariable]:")
            For i As Integer = 1 To n01
                If i <> 1 Then
                    cd.Append(", ")
                End If
                cd.Append(vd(nt).name)
                nt += 1
            Next
            cd.AppendLine("")
        End If

        If nFloat <> 0 Then
            cd.AppendLine("[FloatVariable]:")
            For i As Integer = 1 To nFloat
                If i <> 1 Then
                    cd.Append(", ")
                End If
                cd.Append(vd(nt).name)
                nt += 1
            Next
            cd.AppendLine("")
        End If

        If ncon <> 0 Then
            ' nTotal is reused as the number of swap attempts passed to RandVar, capped at 32.
            If (vd.Length < 32) Then
                nTotal = vd.Length
            Else
                nTotal = 32
            End If

            cd.AppendLine("[Constraint]:")
            For i As Integer = 1 To ncon

                ' The first constraint spans all variables. Later ones shuffle vd and use a random
                ' prefix of 1 to N variables, ending at index nt.
                If i <> 1 Then
                    nt = rand.Next(0, vd.Length)
                    RandVar(vd, rand, nTotal)
                Else
                    nt = vd.Length - 1
                End If
                Dim v As KeyValuePair(Of String, Double)
                If isMaxL Or rand.NextDouble() > 0.5 Then
                    v = CreateExpress(vd, rand, 0, nt, True)
                Else
                    v = CreateExpress(vd, rand, 0, nt, False)
                End If

                ' About 40% of constraints get an upper bound, 40% a lower bound and 20% an
                ' equality. Strict forms shift the bound by 1 so the point still holds strictly: a
                ' value of 37.5 gives "< 38.5" or "> 36.5". Magnitudes of 1e8 or more always take
                ' the non-strict form.
                Dim ru As Double = rand.NextDouble()
                If ru > 0.6 Then
                    If rand.NextDouble > 0.5 Then
                        If Math.Abs(v.Value) < 100000000.0 Then
                            cd.AppendLine(v.Key + " < " + (v.Value + 1S).ToString() + ";")
                        Else
                            cd.AppendLine(v.Key + " ≤ " + (v.Value).ToString() + ";")
                        End If
                    Else
                        cd.AppendLine(v.Key + " ≤ " + (v.Value).ToString() + ";")
                    End If
                ElseIf ru > 0.2 Then
                    If rand.NextDouble > 0.5 Then
                        If Math.Abs(v.Value) < 100000000.0 Then
                            cd.AppendLine(v.Key + " > " + (v.Value - 1S).ToString() + ";")
                        Else
                            cd.AppendLine(v.Key + " ≥ " + (v.Value).ToString() + ";")
                        End If
                    Else
                        cd.AppendLine(v.Key + " ≥ " + (v.Value).ToString() + ";")
                    End If
                Else
                    cd.AppendLine(v.Key + " = " + (v.Value).ToString() + ";")
                End If
            Next
        End If

        ' Hands the problem text and the feasible-solution report back to vMain.
        vMain.code = cd.ToString()
        vMain.result = dir.ToString()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Makes n swap attempts between random positions; a draw where both indices match is skipped,
    ''' so at most n swaps occur. The caller's array is reordered, but each variable keeps its
    ''' value, so later expressions still evaluate at the same point.
    ''' </summary>
    Private Sub RandVar(ByRef var() As ModuleLineProg.LineProgVar, ByRef rand As Random, ByVal n As Integer)
        Dim index1, index2 As Integer
        Dim tmp As ModuleLineProg.LineProgVar
        For i As Integer = 1 To n
            index1 = rand.Next(0, var.Length)
            index2 = rand.Next(0, var.Length)
            If index1 <> index2 Then
                tmp = var(index1)
                var(index1) = var(index2)
                var(index2) = tmp
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes a signed coefficient: plus when the draw exceeds r, otherwise minus. In the minus
    ''' case v is negated, so the caller's value sum uses the printed sign. For example, tmp = 3
    ''' writes " - 3*" and becomes -3. isFirst leaves out the leading spacing on the first term.
    ''' </summary>
    Private Sub AppendConst(ByRef v As Double, isFirst As Boolean, ByRef br As System.Text.StringBuilder, ByRef rand As Random, Optional ByVal r As Double = 0.5)
        If rand.NextDouble > r Then
            If Not isFirst Then
                br.Append(" + " + v.ToString() + "*")
            Else
                br.Append(v.ToString() + "*")
            End If
        Else
            If Not isFirst Then
                br.Append(" - " + v.ToString() + "*")
            Else
                br.Append("-" + v.ToString() + "*")
            End If
            v = -v
        End If
    End Sub

    ''' <summary>
    ''' Returns the expression text and its value at the variables' current values, over indices
    ''' startIndex..endIndex. Callers use that value as the bound or equality for the constraint.
    ''' </summary>
    Private Function CreateExpress(ByRef var() As ModuleLineProg.LineProgVar, ByRef rand As Random, startIndex As Integer, endIndex As Integer, isLine As Boolean) As KeyValuePair(Of String, Double)
        Dim str As New System.Text.StringBuilder
        Dim value As Double = 0
        Dim isFirst As Boolean = True
        Dim tmp As Double
        Dim ix As Double
        If isLine Then
            For index As Integer = startIndex To endIndex
                ' Random.Next excludes its upper limit, so linear coefficients are whole numbers 1
                ' to 999; about 64% of terms are added and the rest subtracted.
                tmp = rand.Next(1, &H3E8S)
                If rand.NextDouble > 0.36 Then
                    value += tmp * var(index).value
                    If Not isFirst Then
                        str.Append(" + " + tmp.ToString() + "*" + var(index).name)
                    Else
                        str.Append(tmp.ToString() + "*" + var(index).name)
                    End If
                Else
                    value -= tmp * var(index).value
                    If Not isFirst Then
                        str.Append(" - " + tmp.ToString() + "*" + var(index).name)
                    Else
                        str.Append("-" + tmp.ToString() + "*" + var(index).name)
                    End If
                End If
                isFirst = False
            Next
        Else
            Dim ix2 As Integer = 0
            For index As Integer = startIndex To endIndex
                ' Draws a base coefficient of 1 to 999. Higher-order terms divide it by 100 or
                ' 1000 to keep their size in check.
                tmp = rand.Next(1, &H3E8S)
                ix = rand.NextDouble()
                ' Each 0.2-wide band picks a term type: linear, square, product of two variables,
                ' degree-three product, or one of the function terms below.
                If ix > 0.8 Then
                    AppendConst(tmp, isFirst, str, rand)
                    str.Append(var(index).name)
                    value += tmp * var(index).value
                ElseIf ix > 0.6 Then
                    tmp /= 100S
                    AppendConst(tmp, isFirst, str, rand)
                    str.Append(var(index).name + "^2")
                    value += tmp * Math.Pow(var(index).value, 2)
                ElseIf ix > 0.4 Then
                    ' The partner index is drawn from 0..endIndex, so it stays within the
                    ' variables this expression covers. It can equal index, which turns the
                    ' product into a square.
                    ix2 = rand.Next(0, endIndex + 1)
                    tmp /= 100S
                    AppendConst(tmp, isFirst, str, rand)
                    str.Append(var(index).name + "*" + var(ix2).name)
                    value += tmp * var(index).value * var(ix2).value
                ElseIf ix > 0.2 Then
                    ix2 = rand.Next(0, endIndex + 1)
                    tmp /= 1000S
                    AppendConst(tmp, isFirst, str, rand)
                    ' The two orders give x*y^2 or x^2*y with the same coefficient scale.
                    If rand.NextDouble() > 0.5 Then
                        str.Append(var(index).name + "*" + var(ix2).name + "^2")
                        value += tmp * var(index).value * Math.Pow(var(ix2).value, 2)
                    Else
                        str.Append(var(index).name + "^2*" + var(ix2).name)
                        value += tmp * Math.Pow(var(index).value, 2) * var(ix2).value
                    End If
                Else
                    ' Draws again and splits into ten bands of 0.1: sine, cosine, their products
                    ' with the variable or a partner, and logarithm terms.
                    ix = rand.NextDouble()
                    If ix > 0.9 Then
                        AppendConst(tmp, isFirst, str, rand)
                        str.Append("sin(" + var(index).name + ")")
                        value += tmp * Math.Sin(var(index).value)
                    ElseIf ix > 0.8 Then
                        AppendConst(tmp, isFirst, str, rand)
                        str.Append("cos(" + var(index).name + ")")
                        value += tmp * Math.Cos(var(index).value)
                    ElseIf ix > 0.7 Then
                        AppendConst(tmp, isFirst, str, rand)
                        str.Append(var(index).name + "*sin(" + var(index).name + ")")
                        value += tmp * Math.Sin(var(index).value) * var(index).value
                    ElseIf ix > 0.6 Then
                        AppendConst(tmp, isFirst, str, rand)
                        str.Append(var(index).name + "*cos(" + var(index).name + ")")
                        value += tmp * Math.Cos(var(index).value) * var(index).value
                    ElseIf ix > 0.5 Then
                        AppendConst(tmp, isFirst, str, rand)
                        ix2 = rand.Next(0, endIndex + 1)
                        str.Append("sin(" + var(index).name + ")*cos(" + var(ix2).name + ")")
                        value += tmp * Math.Sin(var(index).value) * Math.Cos(var(ix2).value)
                    ElseIf ix > 0.4 Then
                        AppendConst(tmp, isFirst, str, rand)
                        ix2 = rand.Next(0, endIndex + 1)
                        str.Append(var(index).name + "*sin(" + var(index).name + ")*cos(" + var(ix2).name + ")")
                        value += tmp * Math.Sin(var(index).value) * Math.Cos(var(ix2).value) * var(index).value
                    ElseIf ix > 0.3 Then
                        AppendConst(tmp, isFirst, str, rand)
                        ix2 = rand.Next(0, endIndex + 1)
                        str.Append(var(ix2).name + "*sin(" + var(index).name + ")*cos(" + var(ix2).name + ")")
                        value += tmp * Math.Sin(var(index).value) * Math.Cos(var(ix2).value) * var(ix2).value
                    ElseIf ix > 0.2 Then
                        AppendConst(tmp, isFirst, str, rand)
                        ' Using 1 + abs keeps the logarithm's argument at least 1, so it is
                        ' defined for any value, including negatives and zero.
                        str.Append("log(1 + abs(" + var(index).name + "))")
                        value += tmp * Math.Log(1S + Math.Abs(var(index).value))
                    ElseIf ix > 0.1 Then
                        AppendConst(tmp, isFirst, str, rand)
                        str.Append(var(index).name + "*log(1 + abs(" + var(index).name + "))")
                        value += tmp * Math.Log(1S + Math.Abs(var(index).value)) * var(index).value
                    Else
                        ' The square times log term grows fastest, so its coefficient is divided
                        ' by 100.
                        tmp /= 100S
                        AppendConst(tmp, isFirst, str, rand)
                        str.Append(var(index).name + "^2*log(1 + abs(" + var(index).name + "))")
                        value += tmp * Math.Log(1 + Math.Abs(var(index).value)) * Math.Pow(var(index).value, 2)
                    End If
                End If
                ' Only the first term of the expression omits the spaced sign.
                isFirst = False
            Next
        End If
        Return New KeyValuePair(Of String, Double)(str.ToString(), value)
    End Function

End Class
