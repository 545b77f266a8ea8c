' Text arguments are turned into numbers or matrices, checked, passed to Run_Function routines,
' and the results are shown. Each argument goes through GetMathIndex, which gives -1 when it does
' not name a matrix variable, or through getSymMatrix followed by CDbl or CInt. A bad argument is
' reported through DispContant with its position, and the routine exits. Results are written to
' Math1 or shown with ShowMatrix, where the optional number picks the output slot. SymSumCall
' builds loop source text through the shared SymSumCode, SymSumIndex and Ans fields. FillScreen
' opens a window that fKeyDown closes.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Text.RegularExpressions
Imports TalteVio

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    '主方程
    '根据矩阵下标返回名字

    Private Function SymSumCall(ByVal temp As Match) As String
        Dim s As String = temp.Value
        Dim Sum As Boolean = s.StartsWith("m")
        ' Mid is 1-based, so this drops the first four characters and the last one, leaving only
        ' the inner argument list for Reg_Integral_2 to split.
        s = Mid(s, 5, s.Length - 5)
        Dim a = Reg_Integral_2.Matches(s).Count
        ' Only 3 to 5 parts are accepted: body, loop variable, then an upper bound, or lower and
        ' upper bounds, with an optional step. SymSumIndex = -1 signals the failure to enclosing
        ' recursive calls, which check it after the nested replace.
        If a > 5 Or a < 3 Then
            SymSumIndex = -1
            Return ""
        End If
        ' a becomes the highest index into sttr, so a = 2 is the three-part form and a = 4 means a
        ' step part is present.
        a -= 1
        Dim sttr(a) As String
        Dim i = 0
        For Each m As Match In Reg_Integral_2.Matches(s)
            sttr(i) = m.Value
            i += 1

        Next

        ' Each call takes a fresh accumulator name from SymSumIndex and appends Dim lines for it
        ' and for the loop variable to the shared SymSumCode, so declarations gather there while
        ' the loop itself is passed back through Ans.
        Dim Name As String = "sk_t" + CStr(SymSumIndex)
        SymSumCode &= "Dim " + sttr(1) + " As Integer" & vbCrLf
        SymSumCode &= "Dim " + Name + " As Double" & vbCrLf
        SymSumIndex += 1
        Dim s1 As String
        ' A match starting with "m" builds a product, so the accumulator starts at 1 and is
        ' multiplied; otherwise it starts at 0 and is summed.
        If Sum Then
            s1 = Name & "=1" & vbCrLf
        Else
            s1 = Name & "=0" & vbCrLf
        End If
        ' The three-part form runs the variable from 0 to the bound inclusive. Otherwise both
        ' bounds are shifted down by one: parts i, 1, 5 give i=1-1 and While(i<=5-1), so i runs 0
        ' to 4, five iterations.
        If a = 2 Then
            s1 &= sttr(1) & "=0" & vbCrLf
            s1 &= "While(" & sttr(1) & "<=" & sttr(2) & ")" & vbCrLf
        Else
            s1 &= sttr(1) & "=" & sttr(2) & "-1" & vbCrLf
            s1 &= "While(" & sttr(1) & "<=" & sttr(3) & "-1)" & vbCrLf
        End If
        ' A body with no nested match is converted by GetShortFunctionExpress and accumulated
        ' directly; the jump to 10 skips the nested expansion and joins the shared step and End
        ' While code.
        If Not (RegSymSum.IsMatch(sttr(0))) Then
            If Sum Then
                s1 &= Name & "*=(" & GetShortFunctionExpress(sttr(0)) & ")" & vbCrLf
            Else
                s1 &= Name & "+=" & GetShortFunctionExpress(sttr(0)) & vbCrLf
            End If
            GoTo 10
        End If
        ' This recursion expands nested matches inside the body first. Each inner call overwrites
        ' Ans with its own loop code, which is collected in Inner, and s becomes the inner
        ' accumulator's name.
        Dim Inner As String = ""
        s = RegSymSum.Replace(sttr(0), Function(m As Match)
                                           Dim r As String = SymSumCall(m)
                                           Inner &= Ans & vbCrLf
                                           Return r
                                       End Function)
        ' A nested call that fails sets SymSumIndex to -1; if it is still -1 here, the whole
        ' expansion is abandoned with an empty result.
        If SymSumIndex = -1 Then Return ""
        ' The inner loop code (Inner) is emitted inside this While, so it reruns on every outer
        ' iteration before the accumulation.
        s1 &= vbCrLf & Inner & vbCrLf & Name & If(Sum, "*=(" & s & ")", "+=" & s) & vbCrLf
10:     If a < 4 Then s1 = s1 & sttr(1) & "+=1" & vbCrLf Else s1 = s1 & sttr(1) & "+=(" & sttr(4) & ")" & vbCrLf
        ' The step written just before this line is +=1 unless a fifth part supplies an explicit
        ' step expression.
        s1 &= "End While" & vbCrLf
        ' The loop text goes back through the shared Ans field, while the return value is the
        ' accumulator name that replaces the match in the caller's expression.
        Ans = s1
        Return Name
    End Function

    ''' <summary>
    ''' Sets up a bounded sigmoid fit. x0 must name a matrix with one observation per row; y0, a00,
    ''' Maxa0 and Mina0 may each be a matrix variable or a literal, and a single value is repeated
    ''' to the needed length.
    ''' </summary>
    Private Sub nlinFitSigmoid(ByVal x0 As String, ByVal y0 As String, ByVal a00 As String, ByVal Maxa0 As String, ByVal Mina0 As String, ByVal LoopSum0 As String, ByVal Error0 As String, ByVal Nbird0 As String)
        Dim index = GetMathIndex(x0)
        If index = -1 Then DispContant("第1个参数必须为矩阵变量", False) : Exit Sub
        Dim x As Matrix = Math1(index)
        Dim x1Len = x.K1.Length

        Dim n As Integer

        ' xlen is the column count, and every parameter vector has xlen + 1 entries, indices 0 to
        ' xlen. A 10×2 matrix gives K1.Length 20, xlen 2 and three parameters.
        Dim xlen = x1Len \ x.m

        Dim y(), a(), maxa(), mina(), d As Double
        index = GetMathIndex(y0)
        ' y needs one value per row of x: a literal or 1-element matrix is repeated x.m times;
        ' otherwise its element count must equal x.m and it is flattened.
        If index = -1 Then
            Try
                d = CDbl(y0)
            Catch ex As Exception
                DispContant("第2个参数有误", False)
                Exit Sub
            End Try
            ReDim y(x.m - 1)
            For n = 0 To x.m - 1
                y(n) = d
            Next
        Else
            If Math1(index).K1.Length = 1 Then
                d = Math1(index).K1(0, 0)
                ReDim y(x.m - 1)
                For n = 0 To x.m - 1
                    y(n) = d
                Next
            Else
                If Math1(index).K1.Length <> x.m Then DispContant("第2个参数的元素个数与第一个参数的行数不一致", False) : Exit Sub
                y = CopyArry2DTo1D(Math1(index).K1)
            End If

        End If

        ' Bounds are read before the start values, but error texts still number arguments by their
        ' position in the call.
        index = GetMathIndex(Maxa0)
        If index = -1 Then
            Try
                d = CDbl(Maxa0)
            Catch ex As Exception
                DispContant("第4个参数有误", False)
                Exit Sub
            End Try
            ReDim maxa(xlen)
            For n = 0 To xlen
                maxa(n) = d
            Next
        Else
            If Math1(index).K1.Length = 1 Then
                d = Math1(index).K1(0, 0)
                ReDim maxa(xlen)
                For n = 0 To xlen
                    maxa(n) = d
                Next
            Else
                If Math1(index).K1.Length <> xlen + 1 Then DispContant("第4个参数的元素个数与第一个参数的行数不一致(为行数+1)", False) : Exit Sub
                maxa = CopyArry2DTo1D(Math1(index).K1)
            End If
        End If

        index = GetMathIndex(Mina0)
        If index = -1 Then
            Try
                d = CDbl(Mina0)
            Catch ex As Exception
                DispContant("第5个参数有误", False)
                Exit Sub
            End Try
            ReDim mina(xlen)
            For n = 0 To xlen
                mina(n) = d
            Next
        Else
            If Math1(index).K1.Length = 1 Then
                d = Math1(index).K1(0, 0)
                ReDim mina(xlen)
                For n = 0 To xlen
                    mina(n) = d
                Next
            Else
                If Math1(index).K1.Length <> xlen + 1 Then DispContant("第5个参数的元素个数与第一个参数的行数不一致(为行数+1)", False) : Exit Sub
                mina = CopyArry2DTo1D(Math1(index).K1)
            End If

        End If
        index = GetMathIndex(a00)
        If index = -1 Then
            Try
                d = CDbl(a00)
            Catch ex As Exception
                DispContant("第3个参数有误", False)
                Exit Sub
            End Try
            ReDim a(xlen)
            For n = 0 To xlen
                a(n) = d
            Next
        Else
            If Math1(index).K1.Length = 1 Then
                d = Math1(index).K1(0, 0)
                ReDim a(xlen)
                For n = 0 To xlen
                    a(n) = d
                Next
            Else
                If Math1(index).K1.Length <> xlen + 1 Then DispContant("第3个参数的元素个数与第一个参数的行数不一致(为行数+1)", False) : Exit Sub
                a = CopyArry2DTo1D(Math1(index).K1)
            End If
        End If

        ' Bounds given in the wrong order are swapped element by element, then each start value is
        ' clamped into its range, so the solver starts inside [mina, maxa].
        For n = 0 To xlen
            If maxa(n) < mina(n) Then
                d = mina(n)
                mina(n) = maxa(n)
                maxa(n) = d
            End If
            If a(n) > maxa(n) Then
                a(n) = maxa(n)
            ElseIf a(n) < mina(n) Then
                a(n) = mina(n)
            End If
        Next
        ' Loop count, error threshold and population size fall back to 3000, 1e-16 and 200
        ' whenever their text does not convert.
        LoopSum0 = getSymMatrix(LoopSum0)
        Dim TimeLoop As Integer
        Try
            TimeLoop = CInt(LoopSum0)
        Catch ex As Exception
            TimeLoop = 3000
        End Try
        Error0 = getSymMatrix(Error0)
        Dim MinCostD As Double
        Try
            MinCostD = CDbl(Error0)
        Catch ex As Exception
            MinCostD = 0.0000000000000001
        End Try

        Nbird0 = getSymMatrix(Nbird0)
        Dim Nbird As Integer
        Try
            Nbird = CInt(Nbird0)
        Catch ex As Exception
            Nbird = 200
        End Try

        ' The fitted parameters are read back from a after this call and stored in the first
        ' output variable as a 1×(xlen+1) row; MinCostD and TimeLoop go to the second and third
        ' output slots.
        Run_Function.nlinFitSigmoid(x.K1, y, a, maxa, mina, Nbird, TimeLoop, MinCostD)
        index = MathIndex(Names(0))
        Math1(index).m = 1
        ReDim Math1(index).K1(0, xlen)
        For n = 0 To xlen
            Math1(index).K1(0, n) = a(n)
        Next
        显示矩阵(Math1(index).K1, 1, index)
        ShowMatrix(MinCostD, 1)
        ShowMatrix(TimeLoop, 2)

    End Sub

    ''' <summary>
    ''' Runs one of four tests chosen by Type_ at level a, which must lie in [0,1], and shows the
    ''' result in the first output. x must be a matrix with at least three elements; y may be a
    ''' matrix variable or a literal wrapped in a new one-row Matrix.
    ''' </summary>
    Private Sub DataTest(ByVal x As String, ByVal y As String, ByVal a As String, ByRef Type_ As Short)
        Dim index = GetMathIndex(x)
        If index = -1 Then DispContant("第1个参数必须为矩阵变量", False) : Exit Sub
        Dim x1 As Matrix = Math1(index)
        If x1.K1.Length < 3 Then DispContant("第1个矩阵变量元素个数必须大于2", False) : Exit Sub

        index = GetMathIndex(y)
        Dim y1 As Matrix
        If index = -1 Then
            y1 = New Matrix()
            y1.m = 1
            Try

                y1.K1(0, 0) = CDbl(y)
            Catch ex As Exception
                DispContant("第2个参数有误", False)
                Exit Sub
            End Try
        Else
            y1 = Math1(index)
        End If

        a = getSymMatrix(a)
        Dim a1 As Double
        Try
            a1 = CDbl(a)
            If a1 < 0 Or a1 > 1 Then
                DispContant("第3个参数的范围在[0,1]", False)
                Exit Sub
            End If

        Catch ex As Exception
            DispContant("第3个参数有误", False)
            Exit Sub
        End Try
        Dim k(0, 0) As Double
        If Type_ = 1 Then

            ' Type 1 uses only the first element of y, so a literal second argument is enough.
            k(0, 0) = Run_Function.TestT1(x1.K1, y1.K1(0, 0), a1)


        ElseIf Type_ = 2 Then
            ' Type 2 passes all of y and receives a matrix result rather than a single value.
            If y1.K1.Length < 2 Then DispContant("第2个矩阵变量元素个数必须大于1", False) : Exit Sub
            k = Run_Function.TestT2(x1.K1, y1.K1, a1)
        ElseIf Type_ = 3 Or Type_ = 4 Then
            ' Types 3 and 4 pair x and y element by element, so both need the same row count and
            ' element count.
            If (x1.m <> y1.m Or x1.K1.Length <> y1.K1.Length) Then DispContant("第1、2个参数必须为同维数的矩阵变量", False) : Exit Sub
            If x1.K1.Length < 3 Then DispContant("第1个参数必须为元素不能少于3个的矩阵变量", False) : Exit Sub
            If Type_ = 3 Then
                k(0, 0) = Run_Function.TestTR(x1.K1, y1.K1, a1)
                a = CStr(a1)
            Else
                k(0, 0) = Run_Function.TestTS(x1.K1, y1.K1, a1)
                a = CStr(a1)
            End If
        End If
        ' A Type_ outside 1 to 4 leaves k as a single zero, which is shown unchanged.
        ShowMatrix(k)

    End Sub

    ''' <summary>
    ''' Opens a borderless, always-on-top window of one solid colour at a given position and size;
    ''' every argument may be left empty.
    ''' </summary>
    Private Sub FillScreen(ByVal x0 As String, ByVal y0 As String, ByVal w0 As String, ByVal h0 As String, ByVal r0 As String, ByVal g0 As String, ByVal b0 As String)
        x0 = getSymMatrix(x0)
        y0 = getSymMatrix(y0)
        w0 = getSymMatrix(w0)
        h0 = getSymMatrix(h0)

        r0 = getSymMatrix(r0)
        g0 = getSymMatrix(g0)
        b0 = getSymMatrix(b0)

        Dim x, y, w, h, r, g, b As Integer

        ' Empty arguments take defaults, and text that does not convert leaves the variable at 0
        ' because the Catch blocks are empty.
        If x0 = "" Then
            x = 0
        Else
            Try
                x = CInt(x0)
            Catch ex As Exception

            End Try
        End If
        If y0 = "" Then
            y = 0
        Else
            Try
                y = CInt(y0)
            Catch ex As Exception

            End Try
        End If

        If w0 = "" Then
            w = My.Computer.Screen.WorkingArea.Width
        Else
            Try
                w = CInt(w0)
            Catch ex As Exception

            End Try
            ' A width below 10, including a failed conversion, falls back to the working-area
            ' width.
            If w < 10 Then w = My.Computer.Screen.WorkingArea.Width
        End If
        If h0 = "" Then
            h = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
        Else
            Try
                h = CInt(h0)
            Catch ex As Exception

            End Try
            ' The height fallback uses the full primary-screen bounds, not the working area, so
            ' the two defaults are measured differently.
            If h < 10 Then h = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
        End If

        If r0 = "" Then
            r = 0
        Else
            Try
                r = CInt(r0)
            Catch ex As Exception

            End Try
        End If
        If g0 = "" Then
            g = 0
        Else
            Try
                g = CInt(g0)
            Catch ex As Exception

            End Try
        End If

        If b0 = "" Then
            b = 0
        Else
            Try
                b = CInt(b0)
            Catch ex As Exception

            End Try
        End If

        ' Each channel is clamped to 0..255, since Color.FromArgb throws for values outside that
        ' range.
        If r < 0 Then r = 0 Else If r > 255 Then r = 255
        If g < 0 Then g = 0 Else If g > 255 Then g = 255
        If b < 0 Then b = 0 Else If b > 255 Then b = 255

        Dim Form1 As New System.Windows.Forms.Form()
        With Form1
            .Width = w
            .Height = h
            .BackColor = System.Drawing.Color.FromArgb(r, g, b)
            .FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
            .Left = x
            ' The window's top edge is placed at y.
            .Top = y
            ' TopMost keeps the window above others; with no border, pressing Escape, handled by
            ' fKeyDown, closes it.
            .TopMost = True
            '添加事件处理
            AddHandler .KeyDown, AddressOf fKeyDown
            .IsMdiContainer = False

        End With
        RichTextBox_math1.AppendText(vbCrLf)
        ' Show is modeless, so the command returns while the window stays open.
        Form1.Show()
    End Sub

    ''' <summary>
    ''' Closes whichever window raised the key event; sender is called late-bound, so the handler
    ''' must be attached only to forms, as FillScreen does.
    ''' </summary>
    Private Sub fKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyValue = System.Windows.Forms.Keys.Escape Then
            sender.Close()
        End If
    End Sub

    '图像
    Private Sub GetPeaks(ByVal x0 As String, ByVal y0 As String, ByVal w0 As String, ByVal h0 As String, ByVal m0 As String, ByVal n0 As String, ByVal m_Split0 As String, ByVal n_Split0 As String, ByVal zoomk0 As String, ByVal k0 As String, ByVal type0 As String)
        ' Parses eleven arguments for Run_Function.GetPeak, which fills xi, yi and zi; these are
        ' then shown as the first three outputs.
        Dim x, y, w, h As Double
        Dim Fm, Fn, Fm_Split, Fn_Split As Integer
        Dim zoomk, k As Double
        Dim Type_ As Short
        Dim xi(0, 0), yi(0, 0), zi(0, 0) As Double

        x0 = getSymMatrix(x0)
        y0 = getSymMatrix(y0)
        w0 = getSymMatrix(w0)

        ' An empty height reuses the already resolved width; n copies m and n_Split copies m_Split
        ' the same way, giving square defaults.
        If h0 = "" Then h0 = w0 Else h0 = getSymMatrix(h0)

        m0 = getSymMatrix(m0)

        If n0 = "" Then n0 = m0 Else n0 = getSymMatrix(n0)

        m_Split0 = getSymMatrix(m_Split0)

        If n_Split0 = "" Then n_Split0 = m_Split0 Else n_Split0 = getSymMatrix(n_Split0)

        zoomk0 = getSymMatrix(zoomk0)
        k0 = getSymMatrix(k0)
        type0 = getSymMatrix(type0)

        Try
            x = CDbl(x0)
        Catch ex As Exception
            DispContant("第1个参数有误", False) : Exit Sub
        End Try
        Try
            y = CDbl(y0)
        Catch ex As Exception
            DispContant("第2个参数有误", False) : Exit Sub
        End Try
        Try
            w = CDbl(w0)
        Catch ex As Exception
            DispContant("第3个参数有误", False) : Exit Sub
        End Try
        Try
            h = CDbl(h0)
        Catch ex As Exception
            DispContant("第4个参数有误", False) : Exit Sub
        End Try

        ' Grid and split counts must be at least 1 and Type_ must be 1 to 3; any failure reports
        ' the argument number and stops before GetPeak runs.
        Try
            Fm = CInt(m0)
            If Fm < 1 Then DispContant("第5个参数必须大于0", False) : Exit Sub
        Catch ex As Exception
            DispContant("第5个参数有误", False) : Exit Sub
        End Try
        Try
            Fn = CInt(n0)
            If Fn < 1 Then DispContant("第6个参数必须大于0", False) : Exit Sub
        Catch ex As Exception
            DispContant("第6个参数有误", False) : Exit Sub
        End Try
        Try
            Fm_Split = CInt(m_Split0)
            If Fm_Split < 1 Then DispContant("第7个参数必须大于0", False) : Exit Sub
        Catch ex As Exception
            DispContant("第7个参数有误", False) : Exit Sub
        End Try
        Try
            Fn_Split = CInt(n_Split0)
            If Fn_Split < 1 Then DispContant("第8个参数必须大于0", False) : Exit Sub
        Catch ex As Exception
            DispContant("第8个参数有误", False) : Exit Sub
        End Try
        Try
            zoomk = CDbl(zoomk0)
        Catch ex As Exception
            DispContant("第9个参数有误", False) : Exit Sub
        End Try
        Try
            k = CDbl(k0)
        Catch ex As Exception
            DispContant("第10个参数有误", False) : Exit Sub
        End Try
        Try
            Type_ = CInt(type0)
            If Type_ < 1 Or Type_ > 3 Then DispContant("第11个参数必须介于1-3之间", False) : Exit Sub
        Catch ex As Exception
            DispContant("第11个参数有误", False) : Exit Sub
        End Try
        Run_Function.GetPeak(x, y, w, h, zoomk, k, Fm, Fn, Fm_Split, Fn_Split, xi, yi, zi, Type_)
        ShowMatrix(xi)
        ShowMatrix(yi, 1)
        ShowMatrix(zi, 2)

    End Sub

    '正态分布

    Private Sub NormalInterval(ByVal x0 As String, ByVal y0 As String, ByVal a0 As String, ByVal sx0 As String, ByVal sy0 As String, ByRef Type_ As Short) '正态分布置信度
        ' Computes a confidence interval into the 1×2 matrix k for the case chosen by Type_, at
        ' confidence level a in [0,1].
        Dim index, index1 As Integer
        index = GetMathIndex(x0)
        If index = -1 Then DispContant("第1个矩阵变量有误", False) : Exit Sub
        a0 = getSymMatrix(a0)
        Dim a As Double
        Try
            a = CDbl(a0)
            If a < 0 Or a > 1 Then DispContant("置信度参数范围有误", False) : Exit Sub
        Catch ex As Exception
            DispContant("置信度参数有误", False) : Exit Sub
        End Try
        Dim k(0, 1) As Double, std As Double

        ' Types 1 to 3 use only the first matrix; type 3 also reads a given mean from y0 and
        ' passes it with True.
        If Type_ = 1 Then '单一数据系列均值
            std = Run_Function.NormalIntervalAvg(Math1(index).K1, a, 0, False, k)
        ElseIf Type_ = 2 Then '单一数据系列标准差
            std = Run_Function.NormalIntervalStd(Math1(index).K1, a, k)
        ElseIf Type_ = 3 Then '单一系列均值 1
            y0 = getSymMatrix(y0)
            Dim Avg As Double
            Try
                Avg = CDbl(y0)
            Catch ex As Exception
                DispContant("第3个参数有误", False) : Exit Sub
            End Try
            std = Run_Function.NormalIntervalAvg(Math1(index).K1, a, Avg, True, k)
        Else
            ' Types 4, 8 and 16 call NormalIntervalAvg2 with modes 2, 4 and 1; only type 16 reads
            ' Sx and Sy from the fourth and fifth arguments.
            index1 = GetMathIndex(y0)
            If index1 = -1 Then DispContant("第2个矩阵变量有误", False) : Exit Sub
            If Type_ = 4 Then '两个系列
                std = Run_Function.NormalIntervalAvg2(Math1(index).K1, Math1(index1).K1, a, 0, 0, 2, k)
            ElseIf Type_ = 8 Then '2均值
                std = Run_Function.NormalIntervalAvg2(Math1(index).K1, Math1(index1).K1, a, 0, 0, 4, k)
            ElseIf Type_ = 16 Then
                sx0 = getSymMatrix(sx0)
                Dim Sx As Double
                Try
                    Sx = CDbl(sx0)
                Catch ex As Exception
                    DispContant("第4个变量有误", False) : Exit Sub
                End Try
                sy0 = getSymMatrix(sy0)
                Dim Sy As Double
                Try
                    Sy = CDbl(sy0)
                Catch ex As Exception
                    DispContant("第5个变量有误", False) : Exit Sub
                End Try
                std = Run_Function.NormalIntervalAvg2(Math1(index).K1, Math1(index1).K1, a, Sx, Sy, 1, k)
            ElseIf Type_ = 32 Then '2标准差
                ' Type 32 reports only success or failure, so std is not set; on failure the
                ' message suggests swapping the two matrices.
                If Not (Run_Function.NormalIntervalStd2(Math1(index).K1, Math1(index1).K1, a, k)) Then DispContant("计算有误,请尝试交换第1、2个变量的位置", False) : Exit Sub
            End If
        End If

        ' Any other Type_ that passes the second-matrix check reaches here with k still all zeros.
        ShowMatrix(k)

        ' std is shown in the second output only when a second output name exists and Type_ is not
        ' 32, which does not compute it.
        If Names.Length > 1 And Type_ <> 32 Then ShowMatrix(std, 1)


    End Sub

End Class
