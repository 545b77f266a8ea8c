' Event handlers that turn control changes on the filter-design form into filter settings,
' recomputations, redraws and coefficient exports. Most handlers push a value into vFIR_ and then
' recompute by one of three routes: UpdateWindow for the FIR window design, UpdateLineSolver for
' the FIR solve from two sample sequences, or IIRFun for IIR designs. Each route ends in Draw,
' which filters the chosen matrix variable on a worker thread and paints on the UI thread. vLoad_
' and vIsSet_ are raised while code changes controls itself so the resulting events don't
' recompute. vIsDraw_ lets only one drawing thread run at a time, and vPlotDist_ shifts the
' original curve along x.
Imports System.Threading
Imports System.Linq.Expressions
Imports System.Threading.Thread

Partial Public Class FormFIR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the window-parameter inputs for the chosen window type. vIsSet_ is held for the
    ''' whole body so that text written into the boxes does not trigger recomputes through
    ''' TextBox_TextChanged, and so the handler does not re-enter.
    ''' </summary>
    Private Sub ComboBox_WindowType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_WindowType.SelectedIndexChanged
        If vIsSet_ Then
        Else
            vIsSet_ = True
            Label_window_a1.Visible = False
            Label_window_a2.Visible = False
            Label_window_a3.Visible = False
            Label_window_a4.Visible = False
            Label_window_a5.Visible = False
            Label_window_a6.Visible = False
            Label_window_a7.Visible = False
            Label_window_a8.Visible = False

            TextBox_window_a1.Visible = False
            TextBox_window_a2.Visible = False
            TextBox_window_a3.Visible = False
            TextBox_window_a4.Visible = False
            TextBox_window_a5.Visible = False
            TextBox_window_a6.Visible = False
            TextBox_window_a7.Visible = False
            TextBox_window_a8.Visible = False

            ' The last list item means no window. Every other index is cast straight to
            ' FirWindowFunType_E, so the combo items must stay in enum order.
            If (ComboBox_WindowType.SelectedIndex + 1) = ComboBox_WindowType.Items.Count Then
                vFIR_.SetWindow(FirWindowFunType_E.Nothing_E)
            Else
                Dim winTy = CType(ComboBox_WindowType.SelectedIndex, ModuleFun2.FirWindowFunType_E)
                vFIR_.SetWindow(winTy)

                Dim num As Integer = vFIR_.GetWindowTypeParamNum(CType(ComboBox_WindowType.SelectedIndex, ModuleFun2.FirWindowFunType_E))
                ' The Integer is tested as a Boolean, so any nonzero count shows a1. A count of -1
                ' also shows every box below.
                If num Then
                    Label_window_a1.Visible = True
                    TextBox_window_a1.Visible = True
                    SetDisp(1, TextBox_window_a1, winTy)
                End If

                If num = -1 Or num = 2 Then
                    Label_window_a2.Visible = True
                    TextBox_window_a2.Visible = True
                    SetDisp(2, TextBox_window_a2, winTy)
                End If

                If num = -1 Or num = 3 Then
                    Label_window_a3.Visible = True
                    TextBox_window_a3.Visible = True
                    SetDisp(3, TextBox_window_a3, winTy)
                End If

                If num = -1 Or num = 4 Then
                    Label_window_a4.Visible = True
                    TextBox_window_a4.Visible = True
                    SetDisp(4, TextBox_window_a4, winTy)
                End If

                If num = -1 Or num = 5 Then
                    Label_window_a5.Visible = True
                    TextBox_window_a5.Visible = True
                    SetDisp(5, TextBox_window_a5, winTy)
                End If

                If num = -1 Or num = 6 Then
                    Label_window_a6.Visible = True
                    TextBox_window_a6.Visible = True
                    SetDisp(6, TextBox_window_a6, winTy)
                End If

                If num = -1 Or num = 7 Then
                    Label_window_a7.Visible = True
                    TextBox_window_a7.Visible = True
                    SetDisp(7, TextBox_window_a7, winTy)
                End If

                If num = -1 Or num = 8 Then
                    Label_window_a8.Visible = True
                    TextBox_window_a8.Visible = True
                    SetDisp(8, TextBox_window_a8, winTy)
                End If
            End If

            ' Must come after the visibility changes, because UpdateWindow reads only the boxes
            ' that are visible.
            UpdateWindow(False)
            vIsSet_ = False
        End If
    End Sub

#Region "Num"
    Private Sub NumericUpDown_SampleF_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_SampleF.ValueChanged
        ' On the window tab the design is redone. Otherwise only an IIR design is recomputed; the
        ' FIR solve tab is left until its own controls change.
        If vLoad_ Or vIsSet_ Then Return
        vFIR_.SetSamplingFrequency(CType(NumericUpDown_SampleF.Value, Double))
        If TabControl1.SelectedTab Is TabPage_Window Then
            UpdateWindow(False)
        Else
            If Not vMethodIsFir_ Then
                IIRFun(False)
            End If
        End If
    End Sub

    Private Sub NumericUpDown_LimitF_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_LimitF.ValueChanged
        If vLoad_ Or vIsSet_ Then Return
        vFIR_.SetLimitFrequency(CType(NumericUpDown_LimitF.Value, Double))
        If TabControl1.SelectedTab Is TabPage_Window Then
            UpdateWindow(False)
        Else
            If Not vMethodIsFir_ Then
                IIRFun(False)
            End If
        End If
    End Sub

    Private Sub NumericUpDown_LimitLow_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_LimitLow.ValueChanged
        If vLoad_ Or vIsSet_ Then Return
        vFIR_.SetLowLimitFrequency(CType(NumericUpDown_LimitLow.Value, Double))
        If TabControl1.SelectedTab Is TabPage_Window Then
            UpdateWindow(False)
        Else
            If Not vMethodIsFir_ Then
                IIRFun(False)
            End If
        End If
    End Sub

    Private Sub NumericUpDown_LimitHigh_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_LimitHigh.ValueChanged
        If vLoad_ Or vIsSet_ Then Return
        vFIR_.SetHighLimitFrequency(CType(NumericUpDown_LimitHigh.Value, Double))
        If TabControl1.SelectedTab Is TabPage_Window Then
            UpdateWindow(False)
        Else
            If Not vMethodIsFir_ Then
                IIRFun(False)
            End If
        End If
    End Sub
#End Region


#Region "Draw"
    ' 外部调用绘图函数
    ' 当前类会有个绘制曲线的线程, 此处负责启动
    Sub Draw(update As Boolean)
        ' A call made while a drawing thread is still running is dropped, not queued. vIsDraw_ is
        ' set before the thread starts, and the thread itself clears it.
        If (vIsDraw_ Or vFIR_.IsOwnData() = False) Then Return

        ' Tells DrawCall whether to refilter the data or only repaint the current lines.
        vIsUpdate_ = update
        vIsDraw_ = True
        Dim thread As New Thread(AddressOf DrawCall)
        thread.Start()
    End Sub

    ' 单纯更新曲线位置
    Private Sub DrawCall2()
        ' Moves the curves along x without refiltering, for a plot-offset change.
        Dim Refre As New Action(Of Boolean)(Sub(t As Boolean)
                                                If (DrawCurve1.Lines(0) Is Nothing) Then Return
                                                DrawCurve1.Initialization()
                                                DrawCurve1.GetBitSize()
                                                DrawCurve1.DrawAxis()
                                                DrawCurve1.DrawLine()
                                                DrawCurve1.UpData()
                                            End Sub)

        ' Runs only when both the original and the filtered line are present.
        If DrawCurve1.Lines.Count = 2 Then
            For i = 0 To vLine1_.x.Length - 1
                ' The original sequence is shifted right by vPlotDist_. With order 5 on the window
                ' tab, vPlotDist_ is 2, so sample i is plotted at i + 2 while the filtered output
                ' stays at i.
                vLine1_.x(i) = i + vPlotDist_
                vLine2_.x(i) = i
            Next
            ' Blocks until the UI thread has painted, so vIsDraw_ is cleared only afterwards.
            Me.EndInvoke(Me.BeginInvoke(Refre, New Object() {True}))
        End If

        vIsDraw_ = False
    End Sub

    Private Sub DrawCall()
        ' Refilters when asked to or when no x axis exists yet (fewer than 2 points). Otherwise it
        ' goes straight to repainting the existing lines.
        If (vIsUpdate_ Or (vLine1_.x.Length < 2)) Then
            If vFIR_.JudgeCoefficient() = False Then
                ' A single Nothing entry marks that there is no valid curve. The paint lambda and
                ' TextBox_PlotInter_TextChanged both check for it and stop early.
                DrawCurve1.Lines = New TalteVio.ClassLine(0) {}
                DrawCurve1.Lines(0) = Nothing
            Else
                Dim index = vMain.GetMathIndex(vVar_)
                ' vIsDraw_ must be cleared on each early return, or every later Draw would be
                ' refused.
                If index = -1 Then vIsDraw_ = False : Return

                Dim m1 As Matrix = vMain.Math1(index)
                Dim length As Integer = m1.K1.Length
                If length < 3 Then vIsDraw_ = False : Return
                ' The matrix is flattened to 1-D, and Filter writes its output into vLine2_.y.
                vLine1_.y = CopyArry2DTo1D(m1.K1)
                If (vFIR_.Filter(vLine1_.y, vLine2_.y) = False) Then
                    DrawCurve1.Lines = New TalteVio.ClassLine(0) {}
                    DrawCurve1.Lines(0) = Nothing
                Else
                    ' ReDim takes an upper bound. For 100 elements, length becomes 99 and ReDim
                    ' x(99) gives 100 points, 0..99.
                    length -= 1
                    ReDim vLine1_.x(length)
                    ReDim vLine2_.x(length)
                    For x = 0 To length
                        vLine1_.x(x) = x + vPlotDist_
                        vLine2_.x(x) = x
                    Next

                    ' The two-entry array is rebuilt only when it is missing. vLine1_ and vLine2_
                    ' were already updated in place above.
                    If DrawCurve1.Lines.Count <> 2 Then
                        ReDim DrawCurve1.Lines(1)
                        DrawCurve1.Lines(0) = vLine1_
                        DrawCurve1.Lines(1) = vLine2_
                    End If
                End If

            End If
        End If

        ' Drawing touches controls, so it must run on the UI thread: this thread always posts it there
        ' (during Load, Mono's InvokeRequired is still False) and waits for the paint to finish, so
        ' vIsDraw_ is cleared only after painting ends.
        Dim RefreshDraw As New Action(Of Boolean)(Sub(t As Boolean)
                                                      If (DrawCurve1.Lines(0) Is Nothing) Then Return
                                                      DrawCurve1.Initialization()
                                                      DrawCurve1.GetBitSize()
                                                      DrawCurve1.DrawAxis()
                                                      DrawCurve1.DrawLine()
                                                      DrawCurve1.UpData()
                                                  End Sub)

        Me.EndInvoke(Me.BeginInvoke(RefreshDraw, New Object() {True}))

        vIsDraw_ = False
    End Sub
#End Region

    Private Sub Button_save_Click(sender As Object, e As EventArgs) Handles Button_save.Click
        ' 对FIR进行特殊的处理
        If vFIR_.IsFir() Then
            Dim vK(0, 0) As Double
            ' Or does not short-circuit, so GetCoefficient runs even when there is no data.
            If vFIR_.GetCoefficient(vK) = False Or vFIR_.IsOwnData() = False Then
                MessageBox.Show("当前没有任何系数可以导出", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                Dim name As String = InputBox("导出矩阵名称", "名称", "fir").ToLower()
                If vMain.NameIsApply(name) Then
                    ' ShowMatrix is called with slot 0, so the export name is written into
                    ' Names(0) just before it.
                    vMain.Names(0) = name
                    vMain.ShowMatrix(vK, 0)
                    vMain.RichTextBox_math1.AppendText(vbCrLf)
                    vMain.Show()
                    vMain.Focus()
                Else
                    MessageBox.Show("名称有误", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If
            Return
        End If

        Dim vK1(0) As Double, vK2(0) As Double
        If Not vFIR_.GetIIRParam(vK1, vK2) Then
            MessageBox.Show("当前没有任何系数可以导出", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        Dim name2 As String = InputBox("导出的两个系数矩阵名称", "名称", "a,b").ToLower()
        ' Spaces are removed before splitting, so "A, B" becomes "a" and "b". A cancelled InputBox
        ' returns an empty string, which splits into one element and is rejected below.
        Dim nameArry = name2.ToLower().Replace(" ", "").Split(",")
        If nameArry.Length <> 2 Then
            MessageBox.Show("输入有误", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        ' Both names are checked before either matrix is written, so a bad second name exports
        ' nothing.
        For i = 0 To 1
            If Not vMain.NameIsApply(nameArry(i)) Then
                MessageBox.Show(nameArry(i) & "不能用做变量名", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
        Next

        ' Names(0) is rewritten before each ShowMatrix call so each matrix gets its own name.
        vMain.Names(0) = nameArry(0)
        vMain.ShowMatrix(vK1, 0)
        vMain.Names(0) = nameArry(1)
        vMain.ShowMatrix(vK2, 0)
        vMain.RichTextBox_math1.AppendText(vbCrLf)
        vMain.Show()
        vMain.Focus()
    End Sub

    Private Sub FormFIR_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Redraws only when both sides exceed 100 pixels. Resize is skipped during loading, but
        ' ResizeEnd has no such guard.
        If vLoad_ Then Return
        If Me.Width > 100 And Me.Height > 100 Then
            DrawCurve1.DrawCurve_SizeChanged()
        End If
    End Sub

    Private Sub FormFIR_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        If Me.Width > 100 And Me.Height > 100 Then
            DrawCurve1.DrawCurve_SizeChanged()
        End If
    End Sub

    Private Sub Button_windowFun_Click(sender As Object, e As EventArgs) Handles Button_windowFun.Click
        ' The explicit button passes True, so failures are reported in message boxes. Automatic
        ' recomputes pass False and stay silent.
        If vMethodIsFir_ Then
            If TabControl1.SelectedTab Is TabPage_Window Then
                UpdateWindow(True)
            Else
                UpdateLineSolver(True)
            End If
        Else
            IIRFun(True)
        End If
    End Sub

    ''' <summary>
    ''' Solves the FIR coefficients from a source sequence and a desired sequence, then redraws.
    ''' With isTip False every failure returns quietly.
    ''' </summary>
    Private Sub UpdateLineSolver(isTip As Boolean)
        If ComboBox_dst.SelectedIndex = ComboBox_src.SelectedIndex Then
            If isTip Then
                MessageBox.Show("【原始序列】与【预期序列】不能为同一个变量.", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Return
        End If

        Dim m1 As Matrix = Nothing, m2 As Matrix = Nothing

        Dim index = vMain.GetMathIndex(CType(ComboBox_src.SelectedItem, String))
        If index = -1 Then
            If isTip Then
                MessageBox.Show("【原始序列】的变量必须为矩阵变量.", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Return
        End If
        m1 = vMain.Math1(index)

        index = vMain.GetMathIndex(CType(ComboBox_dst.SelectedItem, String))
        If index = -1 Then
            If isTip Then
                MessageBox.Show("【预期序列】的变量必须为矩阵变量.", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Return
        End If
        m2 = vMain.Math1(index)

        If m1.K1.Length <> m2.K1.Length Or m1.m <> m2.m Then
            If isTip Then
                MessageBox.Show("【原始序列】与【预期序列】变量维度不一致.", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Return
        End If
        ' Needs at least (order + 4) elements per row. With m = 2 rows and order 10, K1 must hold
        ' at least 28 elements.
        If (NumericUpDown_FilterNum.Value + 4) * m1.m > m1.K1.Length Then
            If isTip Then
                MessageBox.Show("【原始序列】与【预期序列】变量列数太小(相对【滤波阶数】).", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Return
        End If

        ' The sample pair must be set before LineSolve, which takes the order and the LineType
        ' index.
        vFIR_.SetSample(m1.K1, m2.K1)
        Dim ret = vFIR_.LineSolve(NumericUpDown_FilterNum.Value, ComboBox_LineType.SelectedIndex)
        ' A result above 1.0E+200 is treated as a failed solve, and nothing is drawn.
        If ret > 1.0E+200 Then
            If isTip Then
                MessageBox.Show("求解失败, 请加大【原始序列】变量的行数或列数.", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Else
            Draw(True)
        End If
    End Sub

    ''' <summary>
    ''' Collects the visible parameters in order a1..a8, applies them, solves the window design and
    ''' redraws. It returns False at the first visible box that doesn't parse, leaving vFIR_
    ''' untouched.
    ''' </summary>
    Private Function UpdateWindow(isShowTip As Boolean) As Boolean
        Dim Param1 As New List(Of Double)
        If TextBox_window_a1.Visible Then
            Dim P1 As Double = 0
            If Double.TryParse(TextBox_window_a1.Text, P1) = False Then
                If isShowTip Then MessageBox.Show("参数a1有误", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            Else
                Param1.Add(P1)
            End If
        End If
        If TextBox_window_a2.Visible Then
            Dim P1 As Double = 0
            If Double.TryParse(TextBox_window_a2.Text, P1) = False Then
                If isShowTip Then MessageBox.Show("参数a2有误", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            Else
                Param1.Add(P1)
            End If
        End If
        If TextBox_window_a3.Visible Then
            Dim P1 As Double = 0
            If Double.TryParse(TextBox_window_a3.Text, P1) = False Then
                If isShowTip Then MessageBox.Show("参数a3有误", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            Else
                Param1.Add(P1)
            End If
        End If
        If TextBox_window_a4.Visible Then
            Dim P1 As Double = 0
            If Double.TryParse(TextBox_window_a4.Text, P1) = False Then
                If isShowTip Then MessageBox.Show("参数a4有误", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            Else
                Param1.Add(P1)
            End If
        End If
        If TextBox_window_a5.Visible Then
            Dim P1 As Double = 0
            If Double.TryParse(TextBox_window_a5.Text, P1) = False Then
                If isShowTip Then MessageBox.Show("参数a5有误", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            Else
                Param1.Add(P1)
            End If
        End If
        If TextBox_window_a6.Visible Then
            Dim P1 As Double = 0
            If Double.TryParse(TextBox_window_a6.Text, P1) = False Then
                If isShowTip Then MessageBox.Show("参数a6有误", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            Else
                Param1.Add(P1)
            End If
        End If
        If TextBox_window_a7.Visible Then
            Dim P1 As Double = 0
            If Double.TryParse(TextBox_window_a7.Text, P1) = False Then
                If isShowTip Then MessageBox.Show("参数a7有误", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            Else
                Param1.Add(P1)
            End If
        End If
        If TextBox_window_a8.Visible Then
            Dim P1 As Double = 0
            If Double.TryParse(TextBox_window_a8.Text, P1) = False Then
                If isShowTip Then MessageBox.Show("参数a8有误", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            Else
                Param1.Add(P1)
            End If
        End If
        Dim Piv = Param1.Count
        ' An empty list skips SetWindowParam, so the parameters set earlier stay in vFIR_.
        If Piv Then
            Dim p(0) As Double
            p = Param1.ToArray()
            vFIR_.SetWindowParam(p)
        End If

        ' Method index 0 solves with order + 1. This is the same offset used by
        ' NumericUpDown_FilterNum_ValueChanged and ComboBox_Method_SelectedIndexChanged.
        If (ComboBox_Method.SelectedIndex = 0) Then
            vFIR_.SolveByWindow(NumericUpDown_FilterNum.Value + 1)
        Else
            vFIR_.SolveByWindow(NumericUpDown_FilterNum.Value)
        End If
        If isShowTip Then MessageBox.Show("计算完成", "完成", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Draw(True)
        Return True
    End Function

    Private Sub TextBox_TextChanged(sender As TextBox, e As EventArgs) Handles TextBox_window_a3.TextChanged, TextBox_window_a2.TextChanged, TextBox_window_a1.TextChanged, TextBox_window_a4.TextChanged, TextBox_window_a6.TextChanged, TextBox_window_a5.TextChanged, TextBox_window_a8.TextChanged, TextBox_window_a7.TextChanged
        ' Caches each parameter's raw text per window type and parameter number in mapWinParam_,
        ' then recomputes.
        If vIsSet_ Then Return
        ' "TextBox_window_a" is 16 characters, so the text from character 17 on is the parameter
        ' number. For TextBox_window_a3 it gives 3.
        Dim num = CInt(Mid(sender.Name, 17, sender.Name.Length - 16))
        Dim winTy = CType(ComboBox_WindowType.SelectedIndex, ModuleFun2.FirWindowFunType_E)
        If Not mapWinParam_.ContainsKey(winTy) Then
            mapWinParam_.Add(winTy, New Dictionary(Of Integer, String))
        End If
        If mapWinParam_(winTy).ContainsKey(num) Then
            mapWinParam_(winTy)(num) = sender.Text
        Else
            mapWinParam_(winTy).Add(num, sender.Text)
        End If

        Dim P1 As Double = 0
        ' Partial input such as "-" is cached but does not trigger a recompute.
        If Double.TryParse(sender.Text, P1) = False Then Return
        UpdateWindow(False)
    End Sub

    Private Sub NumericUpDown_FilterNum_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_FilterNum.ValueChanged
        If TabControl1.SelectedTab Is TabPage_Window Then
            ' The window design delays by (order - 1) / 2 samples. Order 7 gives 3 and order 8
            ' gives 3.5. The solve tab uses no shift, and on the IIR tab vPlotDist_ is left
            ' unchanged.
            vPlotDist_ = CType(NumericUpDown_FilterNum.Value - 1, Double) / 2
        ElseIf TabControl1.SelectedTab Is TabPage_Solve Then
            vPlotDist_ = 0
        End If
        If vLoad_ Or vIsSet_ Then
            TextBox_PlotInter.Text = vPlotDist_.ToString()
            Return
        End If
        If (ComboBox_Method.SelectedIndex = 0) Then
            vFIR_.SetFilterOrder(NumericUpDown_FilterNum.Value + 1)
        Else
            vFIR_.SetFilterOrder(NumericUpDown_FilterNum.Value)
        End If
        ' vLoad_ keeps the text change from starting a shift-only redraw. The recompute below
        ' redraws anyway.
        vLoad_ = True
        TextBox_PlotInter.Text = vPlotDist_.ToString()
        vLoad_ = False

        If TabControl1.SelectedTab Is TabPage_Window Then
            UpdateWindow(False)
        Else
            If Not vMethodIsFir_ Then
                IIRFun(False)
            End If
        End If
    End Sub

    Private Sub ComboBox_Var_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_Var.SelectedIndexChanged
        If vLoad_ Or vIsSet_ Then Return
        vVar_ = CType(ComboBox_Var.SelectedItem, String)
        ' Panel1 is visible in normalised-filter mode. Setting ComboBox_dispVar here fires its
        ' handler, which keeps the two variable lists in step.
        If Not Panel1.Visible Then
            ComboBox_dispVar.SelectedIndex = ComboBox_Var.SelectedIndex
            If vFIR_.IsOwnData() Then
                Draw(True)
            End If
        End If
    End Sub

    Private Sub CheckBox_norm_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_norm.CheckedChanged
        If CheckBox_norm.Checked Then
            TextBox_NormMul.Enabled = True
        Else
            TextBox_NormMul.Enabled = False
        End If

        If vLoad_ Then Return

        If CheckBox_norm.Checked Then
            ' Reuses the text handler so the multiplier already typed is applied.
            TextBox_NormMul_TextChanged(Nothing, Nothing)
        Else
            ' Unchecking passes 1.0E+300 in place of a user multiplier. Only the window tab is
            ' refreshed afterwards.
            vFIR_.Nrom(1.0E+300)
            If TabControl1.SelectedTab IsNot TabPage_Window Then Return
            UpdateWindow(False) ' 刷新窗函数的参数
        End If
    End Sub

    Private Sub TextBox_NormMul_TextChanged(sender As Object, e As EventArgs) Handles TextBox_NormMul.TextChanged
        If vLoad_ Then Return

        Dim Setvalue As Double
        ' Unparsable text is ignored, and the previous setting stays in vFIR_.
        If Double.TryParse(TextBox_NormMul.Text, Setvalue) = False Then Return
        vFIR_.Nrom(Setvalue)
        If TabControl1.SelectedTab Is TabPage_Window Then
            UpdateWindow(False) ' 刷新窗函数的参数
        Else
            If Not vMethodIsFir_ Then
                IIRFun(False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A manual plot offset only moves the curves, through DrawCall2. It uses the same one-thread
    ''' guard as Draw and does not refilter.
    ''' </summary>
    Private Sub TextBox_PlotInter_TextChanged(sender As Object, e As EventArgs) Handles TextBox_PlotInter.TextChanged
        If vLoad_ Then Return

        Dim setValue As Double
        If Double.TryParse(TextBox_PlotInter.Text, setValue) = False Then Return
        vPlotDist_ = setValue

        ' Stops when there is no valid curve yet.
        If DrawCurve1.Lines(0) Is Nothing Then
            Return
        End If
        If DrawCurve1.Lines.Count = 2 Then
            If (vIsDraw_ Or vFIR_.IsOwnData() = False) Then Return

            vIsDraw_ = True
            Dim thread As New Thread(AddressOf DrawCall2)
            thread.Start()
        End If
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        If vLoad_ Then Return

        ' Resets the plot offset to the default for the new tab. vLoad_ keeps the text change from
        ' triggering a redraw, and nothing is recomputed here.
        If TabControl1.SelectedTab Is TabPage_Window Then
            vLoad_ = True
            vPlotDist_ = (CType(NumericUpDown_FilterNum.Value, Double) - 1) / 2
            TextBox_PlotInter.Text = vPlotDist_.ToString()
            vLoad_ = False
        ElseIf TabControl1.SelectedTab Is TabPage_Solve Then
            vLoad_ = True
            vPlotDist_ = 0
            TextBox_PlotInter.Text = vPlotDist_.ToString()
            vLoad_ = False
        End If
    End Sub

    ''' <summary>
    ''' Shared by the source, desired and line-type combos. It recomputes silently because an
    ''' incomplete selection is normal while the user is still choosing.
    ''' </summary>
    Private Sub ComboBox_src_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_dst.SelectedIndexChanged, ComboBox_src.SelectedIndexChanged, ComboBox_LineType.SelectedIndexChanged
        If vLoad_ Then Return
        UpdateLineSolver(False)
    End Sub

    Private Sub ComboBox_Method_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_Method.SelectedIndexChanged
        ' Indices above 1 are the normalised filters. They are forwarded with the same index to
        ' ComboBox_Filter2, and the FIR/IIR tabs are left as they are.
        If ComboBox_Method.SelectedIndex > 1 Then
            ComboBox_Filter2.SelectedIndex = ComboBox_Method.SelectedIndex
            Panel1.Visible = True
            Return
        End If
        Dim wasFir = vMethodIsFir_
        ' Index 0 is FIR and index 1 is IIR.
        vMethodIsFir_ = (ComboBox_Method.SelectedIndex <> 1)

        TabControl1.TabPages.Clear()

        ' vOder_ keeps the order of the other family. When switching from FIR order 20 to IIR with
        ' vOder_ = 4, Od becomes 4 and vOder_ becomes 20. Switching back restores 20.
        Dim Od = vOder_ ' 先把旧的滤波阶数存起来
        If wasFir = vMethodIsFir_ AndAlso Not vLoad_ Then
            Od = NumericUpDown_FilterNum.Value
        Else
            vOder_ = NumericUpDown_FilterNum.Value ' 记录当前的滤波阶数
        End If

        CheckBox_norm.Enabled = vMethodIsFir_
        TextBox_NormMul.Enabled = vMethodIsFir_
        If vMethodIsFir_ Then
            TabControl1.TabPages.Add(TabPage_Window)
            TabControl1.TabPages.Add(TabPage_Solve)
            TabControl1.SelectedTab = TabPage_Window

            ' The minimum is set before the saved order is written back into the control.
            NumericUpDown_FilterNum.Minimum = 3
        Else
            TabControl1.TabPages.Add(TabPage_IIRFun)
            TabControl1.SelectedTab = TabPage_IIRFun

            NumericUpDown_FilterNum.Minimum = 1
        End If

        ' Changing Value also raises NumericUpDown_FilterNum_ValueChanged.
        NumericUpDown_FilterNum.Value = Od ' 恢复滤波阶数

        If (ComboBox_Method.SelectedIndex = 0) Then
            vFIR_.SetFilterOrder(Od + 1)
        Else
            vFIR_.SetFilterOrder(Od)
        End If

        If vLoad_ Then Return
        If vMethodIsFir_ Then
            UpdateWindow(False)
        Else
            IIRFun(False)
        End If
    End Sub

#Region "iir"
    Private Sub TextBox_IIR_Gain_TextChanged(sender As Object, e As EventArgs) Handles TextBox_IIR_Gain.TextChanged
        If vLoad_ Then Return
        Dim Gain As Double
        ' The parsed value isn't used here. The recompute only runs once the text is a number.
        If Double.TryParse(TextBox_IIR_Gain.Text, Gain) = False Then Return
        IIRFun(False)
    End Sub

    Private Sub ComboBox_IIRFun_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_IIRFun.SelectedIndexChanged
        Dim ty = CType(ComboBox_IIRFun.SelectedIndex, ModuleFun2.IIRType_E)
        Dim IsChebyshev = (ty = ModuleFun2.IIRType_E.ChebyshevI_E Or ty = ModuleFun2.IIRType_E.ChebyshevII_E)
        TextBox_IIR_Ap.Visible = IsChebyshev
        Label_IIR_Dist.Visible = IsChebyshev

        If vLoad_ Then Return
        IIRFun(False)
    End Sub

    Private Sub TextBox_IIR_Dist_TextChanged(sender As Object, e As EventArgs) Handles TextBox_IIR_Ap.TextChanged
        If vLoad_ Then Return
        Dim Ap As Double
        If Double.TryParse(TextBox_IIR_Ap.Text, Ap) = False Then Return
        IIRFun(False)
    End Sub
#End Region


#Region "归一化滤波器"
    Private Sub ComboBox_Filter2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_Filter2.SelectedIndexChanged
        ' Indices 0 and 1 hand control back to the FIR/IIR method combo, whose handler rebuilds
        ' the tabs. The panel is then hidden.
        If ComboBox_Filter2.SelectedIndex < 2 Then
            ComboBox_Method.SelectedIndex = ComboBox_Filter2.SelectedIndex
            Panel1.Hide()
        Else
            ' An index with no entry in mapFilter_ does nothing.
            If mapFilter_.ContainsKey(ComboBox_Filter2.SelectedIndex) Then
                Dim ty = mapFilter_(ComboBox_Filter2.SelectedIndex)
                Dim page As TabPage = mapFilter2_(ty)
                If TabControl_NormFilter.TabPages.Count Then
                    ' The page is replaced only when a different filter is chosen, so reselecting
                    ' the same filter leaves the tab alone.
                    If TabControl_NormFilter.TabPages(0) IsNot page Then
                        TabControl_NormFilter.TabPages.Clear()
                        TabControl_NormFilter.TabPages.Add(page)
                    End If
                Else
                    TabControl_NormFilter.TabPages.Add(page)
                End If
                RunNormFilter(ty)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Dispatches to the routine for the chosen normalised filter. Any type not listed is ignored.
    ''' </summary>
    Private Sub RunNormFilter(ty As FilterType_E)
        Select Case ty
            Case FilterType_E.MeanFilter_E
                MeanFilter()
            Case FilterType_E.MeanSquaredFilter_E
                SquaredMeanFilter()
            Case FilterType_E.SquaredFilter_E
                SquaredFilter()
            Case FilterType_E.MedianFilter_E
                MedianFilter()
            Case FilterType_E.SqrtFilter_E
                SqrtFilter()
            Case FilterType_E.MaxFilter_E
                MaxFilter()
            Case FilterType_E.MinFilter_E
                MinFilter()
            Case FilterType_E.CutAmp_E
                CutAmpFilter()
            Case FilterType_E.LimitAmp_E
                LimitAmpFilter()
            Case FilterType_E.NLMSFilter_E
                NLMSFilter()
            Case FilterType_E.EKFFilter_E
                EKFFilter()
            Case FilterType_E.SavitzkyGolayFilter_E
                SavitzkyGolayFilter()
            Case FilterType_E.WhittakerFilter_E
                WhittakerFilter()
            Case FilterType_E.RadialFunFilter_E
                RadialFunFilter()
            Case FilterType_E.ConvFilter_E
                ConvFilter()
            Case Else
                Return
        End Select
    End Sub

    Private Sub ComboBox_dispVar_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_dispVar.SelectedIndexChanged
        If vLoad_ Then Return
        ' vLoad_ makes ComboBox_Var's handler return at once, so it does not start a FIR/IIR
        ' redraw.
        vLoad_ = True
        vVar_ = CType(ComboBox_dispVar.SelectedItem, String)
        ComboBox_Var.SelectedIndex = ComboBox_dispVar.SelectedIndex
        vLoad_ = False
        ' In normalised-filter mode the selected filter is rerun on the newly chosen variable.
        If ComboBox_Filter2.SelectedIndex > 1 Then
            ComboBox_Var.SelectedIndex = ComboBox_dispVar.SelectedIndex
            If mapFilter_.ContainsKey(ComboBox_Filter2.SelectedIndex) Then
                Dim ty = mapFilter_(ComboBox_Filter2.SelectedIndex)
                RunNormFilter(ty)
            End If
        End If
    End Sub

    Private Sub NumericUpDown1_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_maxFilterNum.ValueChanged
        ' Has no vLoad_ guard, so it reruns the max filter on every change, including those made
        ' while loading.
        MaxFilter()
    End Sub

#End Region
End Class
