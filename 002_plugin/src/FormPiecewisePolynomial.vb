''' <summary>
''' Fits a piecewise polynomial to two data matrices picked from the main window (vMain) and
''' previews the result as LaTeX and as a chart. The breakpoints are either typed into
''' RichTextBox_b, when ComboBox_b index 0 is selected, or taken from a named matrix.
''' Button_calc_Click builds a native-backed ClassByPiecewisePoly, adds the rows of ListView_Fixed
''' as constraints, initializes it with piecePoly_init, sets the data, and then renders the formula
''' and the fitted curve. Button_opt_Click generates solver script code that reattaches to the same
''' native pointer, and OptDone refreshes the display when the solver finishes. The shared fields
''' poly_, free_ and solver_ decide which window closes the native object and when.
''' </summary>
Public Class FormPiecewisePolynomial

  ''' <summary>
  ''' Gates the change handlers, which can fire while Load is still filling the combos and before
  ''' the chart is set up.
  ''' </summary>
  Dim loadIsOK_ As Boolean = False

  Private Sub FormPiecewisePolynomial_Load(sender As Object, e As EventArgs) Handles Me.Load
    Me.Icon = vMain.Icon

    For Each vM In vMain.Math1
      ComboBox_x.Items.Add(vM.Name)
      ComboBox_y.Items.Add(vM.Name)
      ComboBox_b.Items.Add(vM.Name)
    Next

    ' Index 0 of ComboBox_b means the typed breakpoints (see getBSize and Button_calc_Click), so
    ' it is selected unconditionally as the default.
    ComboBox_b.SelectedIndex = 0

    ' These are set while loadIsOK_ is still False, so the change handler returns early; the
    ' explicit call further down then draws the raw data once.
    If ComboBox_x.Items.Count <> 0 Then
      ComboBox_x.SelectedIndex = 0
      ComboBox_y.SelectedIndex = 0
    End If

    loadIsOK_ = True
    DrawCurve_.IsShowLabel = True
    DrawCurve_.Axis_X_Text = "x"
    DrawCurve_.Axis_Y_Left_Text = "y"
    DrawCurve_.Title = "数据"
    DrawCurve_.AxisTextFont = New Font(Me.Font.FontFamily, 12)
    DrawCurve_.GetBitSize()
    DrawCurve_.DrawAxis()
    DrawCurve_.UpData()
    ComboBox_x_SelectedIndexChanged(Nothing, Nothing)

    ' The model preview is run from a timer tick rather than inline; LoadTime disables the timer,
    ' so it fires only once.
    time_.Interval = 100
    time_.Enabled = True
    AddHandler time_.Tick, AddressOf Me.LoadTime
  End Sub

  Private time_ As New Timer
  Private Sub LoadTime()
    time_.Enabled = False
    NumericUpDown_n_ValueChanged(Nothing, Nothing)
  End Sub

  ''' <summary>
  ''' Counts breakpoints with the same tokenizing as Button_calc_Click but builds no matrix. Typed
  ''' text has line breaks turned into commas and spaces removed, and each nonempty token must be
  ''' inf, -inf or a number, so "0, 1\n2,inf" gives 4. Returns -1 on any bad token or when no tokens
  ''' remain. Otherwise a matrix name gives its element count and a bare number gives 1.
  ''' </summary>
  Private Function getBSize() As Integer
    If ComboBox_b.SelectedIndex = 0 Then
      Dim str As String = RichTextBox_b.Text.Replace(vbCr, ",").Replace(vbLf, ",").Replace(" ", "")
      ' If narrowing throws, the exception is swallowed and the text is used unnarrowed.
      Try
        str = StrConv(str, VbStrConv.Narrow)
      Catch ee As Exception
      End Try
      str = str.ToLower

      Dim strArry() As String = str.Split(",")
      Dim dd As Double, n as Integer = 0

      For Each tmp In strArry
        If tmp = "" Then Continue For
        If tmp = "inf" Or tmp = "-inf" Then
          n += 1
        Else
          If Not Double.TryParse(tmp, dd) Then
            Return - 1
          End If

          n += 1
        End If
      Next

      If n = 0 Then
        Return - 1
      Else
        Return n
      End If
    End If

    ' For any index other than 0, a matrix name is tried first and a numeric literal second.
    Dim ind As Integer = vMain.GetMathIndex(ComboBox_b.Text)
    If ind <> - 1 Then
      Return vMain.Math1(ind).K1.Length
    End If

    Dim dv As Double
    If Double.TryParse(ComboBox_b.Text, dv) Then
      Return 1
    Else
      Return - 1
    End If
  End Function

  Private Sub ComboBox_b_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_b.SelectedIndexChanged
    RichTextBox_b.Enabled = (ComboBox_b.SelectedIndex = 0)
  End Sub

  Private Sub NumericUpDown_n_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_n.ValueChanged
    If Not loadIsOK_ Then Exit Sub

    ' A temporary object used only to render the generic model formula for the current breakpoint
    ' count and degree; it is closed right after. A -1 count from getBSize is passed through as
    ' is.
    Dim newPoly As New ModuleExportClass.ClassByPiecewisePoly

    Dim str As String = "<div style=""MARGIN:0cm 0cm 0pt;FONT-FAMILY:" & Me.Font.Name & ";FONT-SIZE:14.5pt;""><meta http-equiv=""content-type"" content=""text/html;charset=gbk""/><P>"
    WebBrowser_web.DocumentText = ConstLatexLink & str & "$$" & newPoly.GetModel(getBSize(), CInt(NumericUpDown_n.Value)) & "$$</div>"

    newPoly.Close()
  End Sub

  Private Sub FormPiecewisePolynomial_Resize(sender As Object, e As EventArgs) Handles Me.Resize
    WebBrowser_web.Refresh()
  End Sub


  ''' <summary>
  ''' poly_ is the last computed model; free_ is True while this form must close it; solver_ is the
  ''' latest optimizer window, whose generated code uses poly_'s pointer.
  ''' </summary>
  Dim poly_ As ModuleExportClass.ClassByPiecewisePoly = Nothing,
    free_ As Boolean = True, solver_ As FormRCSolver = Nothing

  Public vMain As FormNumber
  Private Sub Button_calc_Click(sender As Object, e As EventArgs) Handles Button_calc.Click
    Dim ind1 As Integer = vMain.GetMathIndex(ComboBox_x.Text)
    If ind1 = - 1 Then
      MessageBox.Show("【" & Label_x.Text & "】参数有误")
      Exit Sub
    End If

    Dim ind2 As Integer = vMain.GetMathIndex(ComboBox_y.Text)
    If ind2 = - 1 Then
      MessageBox.Show("【" & Label_y.Text & "】参数有误")
      Exit Sub
    End If

    ' Only the total element counts are compared, not the shapes.
    If vMain.Math1(ind1).K1.Length <> vMain.Math1(ind2).K1.Length Then
      MessageBox.Show("【" & Label_x.Text & "】与【" & Label_y.Text & "】维度不匹配")
      Exit Sub
    End If

    Dim M1 As Matrix
    ' Typed breakpoints become a 1-row matrix, with inf and -inf mapped to infinities; for example
    ' "-inf,0,inf" gives the row [-inf, 0, inf].
    If ComboBox_b.SelectedIndex = 0 Then
      Dim list_b As New List(Of Double), tmp_b As Double

      Dim str As String = RichTextBox_b.Text
      Try
        str = StrConv(str, VbStrConv.Narrow)
      Catch ee As Exception
      End Try
      str = str.Replace(vbCr, ",").Replace(vbLf, ",").Replace(" ", "").ToLower

      Dim strArry() As String = str.Split(",")
      For Each st In strArry
        If st = "" Then Continue For
        If st = "inf" Then
          list_b.Add(Double.PositiveInfinity)
        ElseIf st = "-inf" Then
          list_b.Add(Double.NegativeInfinity)
        Else
          If Not Double.TryParse(st, tmp_b) Then
            MessageBox.Show("【" & Label_b.Text & "】参数有误")
            Exit Sub
          End If
          list_b.Add(tmp_b)
        End If
      Next

      If list_b.Count = 0 Then
        MessageBox.Show("【" & Label_b.Text & "】参数有误")
        Exit Sub
      End If

      M1 = New Matrix
      ReDim M1.K1(0, list_b.Count - 1)

      For i = 0 To list_b.Count - 1
        M1.K1(0, i) = list_b(i)
      Next
    Else
      Dim ind As Integer = vMain.GetMathIndex(ComboBox_b.Text)
      If ind = - 1 Then
        MessageBox.Show("【" & Label_b.Text & "】参数有误")
        Exit Sub
      End If
      ' A named matrix is used with whatever shape it has; only its element count and first
      ' element reach piecePoly_init.
      M1 = vMain.Math1(ind)
    End If


    ' Close the previous object only while this window still owns it. After an export the main
    ' window holds it, so it must stay alive; a solver window still open for it closes it.
    If free_ And poly_ IsNot Nothing Then
      If solver_ IsNot Nothing AndAlso Not solver_.IsDisposed Then
        Dim old = poly_
        AddHandler solver_.FormClosed, Sub() old.Close()
      Else
        poly_.Close()
      End If
    End If

    ' A fresh object on every calculation; free_ is reset because this one has not been exported.
    poly_ = New ModuleExportClass.ClassByPiecewisePoly
    free_ = True

    ' Columns 1 to 3 hold the derivative order, the x value and the required value, as written by
    ' the add menu handler; a row in any other form would make CInt or CDbl throw.
    For Each itm As ListViewItem In ListView_Fixed.Items
      poly_.AddConstraint(CInt(itm.SubItems(1).Text), CDbl(itm.SubItems(2).Text), CDbl(itm.SubItems(3).Text))
    Next

    ' M1.K1(0, 0) is passed as the start of the breakpoint array, with M1.K1.Length as its count;
    ' return codes 2 and 1 abort, and any other value continues.
    Dim er As Byte = piecePoly_init(poly_.GetPtr, CInt(NumericUpDown_n.Value), M1.K1.Length, CInt(NumericUpDown_diffN.Value), M1.K1(0, 0))

    ' On failure poly_ stays assigned with free_ True, so the next calculation or closing the form
    ' still closes it.
    If er = 2 Then
      MessageBox.Show("当前设置与强制约束条件矛盾")
      Exit Sub
    ElseIf er = 1 Then
      MessageBox.Show("参数设置有误,无法正常初始化模型")
      Exit Sub
    End If


    ' The data must be set before CalcError; GetResult then formats the fitted formula.
    poly_.SetOptData(vMain.Math1(ind1).K1, vMain.Math1(ind2).K1)
    poly_.CalcError()

    Dim str2 As String = "<div style=""MARGIN:0cm 0cm 0pt;FONT-FAMILY:" & Me.Font.Name & ";FONT-SIZE:14.5pt;""><meta http-equiv=""content-type"" content=""text/html;charset=gbk""/><P>"
    WebBrowser_web.DocumentText = ConstLatexLink & str2 & "$$" & poly_.GetResult & "$$</div>"

    NewPlot()
    MessageBox.Show("计算完毕")
  End Sub

  Private Sub FormPiecewisePolynomial_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
    ' An exported object (free_ False) is left open for the main window.
    If free_ And poly_ IsNot Nothing Then
      poly_.Close()
    End If
  End Sub

  Private Sub Button_export_Click(sender As Object, e As EventArgs) Handles Button_export.Click
    If poly_ IsNot Nothing Then
      ' After this, neither the next calculation nor closing the form closes this object.
      vMain.SaveObject("poly", poly_)
      free_ = False
      MessageBox.Show("已经将对象导出到主程序窗口界面,对象名称为:poly")
    Else
      MessageBox.Show("当前没有可用对象进行导出")
    End If
  End Sub

  ''' <summary>
  ''' Handles both combos. The raw data is drawn only when both names resolve, their lengths match
  ''' and there are at least 2 points. Lines is reset to that single line, which drops any fitted
  ''' curve, so NewPlot recreates one.
  ''' </summary>
  Private Sub ComboBox_x_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_y.SelectedIndexChanged, ComboBox_x.SelectedIndexChanged
    If Not loadIsOK_ Then Exit Sub

    Dim ind1 As Integer = vMain.GetMathIndex(ComboBox_x.Text)
    If ind1 = - 1 Then Exit Sub

    Dim ind2 As Integer = vMain.GetMathIndex(ComboBox_y.Text)
    If ind2 = - 1 Then Exit Sub

    Dim M1 As Matrix = vMain.Math1(ind1), M2 As Matrix = vMain.Math1(ind2)
    If M1.K1.Length <> M2.K1.Length Then Exit Sub
    If M1.K1.Length < 2 Then Exit Sub

    Dim newLine As New TalteVio.ClassLine
    newLine.Name = "原始数据"
    newLine.x = ModuleFun.CopyArry2DTo1D(M1.K1)
    newLine.y = ModuleFun.CopyArry2DTo1D(M2.K1)
    newLine.YAxisIsLeft = True
    newLine.IsShowLine = True
    newLine.IsShowDataPoint = False
    newLine.X_Is_Incremental = DrawCurve_.Data_Is_Incremental(newLine.x)
    newLine.Pen = New Pen(Brushes.Blue, 2.0)

    ReDim DrawCurve_.Lines(0)
    DrawCurve_.IsShowLabel = True
    DrawCurve_.Lines(0) = newLine
    DrawCurve_.X_IsSame = True
    DrawCurve_.IsDoubleYAxis = False
    DrawCurve_.Initialization()
    DrawCurve_.GetBitSize()
    DrawCurve_.DrawAxis()
    DrawCurve_.DrawLine()
    DrawCurve_.DrawLabel()
    DrawCurve_.UpData()
    DrawCurve_.StartOK = True
  End Sub

  ''' <summary>
  ''' Overlays the fitted curve: adds or reuses a second line that shares the raw x array and fills
  ''' its y by evaluating poly_ natively at each x. It relies on Lines(0) being the raw data from
  ''' the combo handler.
  ''' </summary>
  Private Sub NewPlot()
    If DrawCurve_.Lines Is Nothing Or poly_ Is Nothing Then Exit Sub

    Dim L1 As TalteVio.ClassLine = DrawCurve_.Lines(0)
    If L1 Is Nothing Or poly_.GetPtr = IntPtr.Zero Then Exit Sub

    Dim L2 As TalteVio.ClassLine
    ' Only the first call after a raw redraw creates L2; later calls overwrite its y values in
    ' place.
    If DrawCurve_.Lines.Count = 1 Then
      L2 = New TalteVio.ClassLine

      ReDim DrawCurve_.Lines(1)
      DrawCurve_.Lines(0) = L1
      DrawCurve_.Lines(1) = L2

      L2.x = L1.x
      ReDim L2.y(L1.y.Length - 1)
      L2.YAxisIsLeft = True
      L2.IsShowLine = True
      L2.IsShowDataPoint = False
      L2.X_Is_Incremental = L1.X_Is_Incremental
      L2.Pen = New Pen(Brushes.Red, 2.0)
      L2.Name = "拟合模型"
    Else
      L2 = DrawCurve_.Lines(1)
    End If

    ' Writes L2.x.Length values starting at L2.y(0); L2.y was sized from L1.y, whose length equals
    ' L1.x's because the combo handler required matching lengths.
    piecePoly_calcY(poly_.GetPtr, L2.x(0), L2.y(0), L2.x.Length)

    DrawCurve_.X_IsSame = True
    DrawCurve_.IsDoubleYAxis = False
    DrawCurve_.Initialization()
    DrawCurve_.GetBitSize()
    DrawCurve_.DrawAxis()
    DrawCurve_.DrawLine()
    DrawCurve_.DrawLabel()
    DrawCurve_.UpData()
    DrawCurve_.StartOK = True
  End Sub

  Private Sub Button_opt_Click(sender As Object, e As EventArgs) Handles Button_opt.Click
    If poly_ Is Nothing OrElse poly_.GetPtr = IntPtr.Zero Then
      MessageBox.Show("请先执行【计算】初始化对象")
      Exit Sub
    End If

    ' A 2-element buffer filled through minVar(0); the returned count is -1 when uninitialized and
    ' 0 when there are no free breakpoints, and the two values become the vmin and vmax bound
    ' matrices.
    Dim minVar(1) As Double

    Dim varSize As Integer = piecePoly_getOptParam(poly_.GetPtr, minVar(0))
    If varSize = - 1 Then
      MessageBox.Show("请先执行【计算】初始化对象")
      Exit Sub
    End If

    If varSize = 0 Then
      MessageBox.Show("当前实际没有分段,【计算】已经是最佳结果")
      Exit Sub
    End If

    Dim sBuilder As New Text.StringBuilder
    ' The script rebuilds a ClassByPiecewisePoly from the pointer's decimal text, so TargetFun and
    ' RunEnd act on poly_ itself; poly_ must stay alive while the solver runs, which is why
    ' solver_ is kept.
    sBuilder.AppendLine("Public Function TargetFun(ByRef var() As Double, ByRef obj As List(Of Object)) As Double")
    sBuilder.AppendLine("  Dim poly As New ClassByPiecewisePoly(" & poly_.GetPtr.ToString() & ")")
    sBuilder.AppendLine("  poly.SetVar(var)")
    sBuilder.AppendLine("  Return poly.CalcError()")
    sBuilder.AppendLine("End Function")
    sBuilder.AppendLine("")

    sBuilder.AppendLine("Public Sub RunEnd(ByVal er As Double, ByRef var() As Double, ByRef obj As List(Of Object))")
    sBuilder.AppendLine("  Dim poly As New ClassByPiecewisePoly(" & poly_.GetPtr.ToString() & ")")
    sBuilder.AppendLine("  poly.SetVar(var)")
    sBuilder.AppendLine("End Sub")

    Dim RunCalc As New FormRCSolver
    solver_ = RunCalc
    RunCalc.setForm(vMain)
    ' OptDone is registered as the solver's completion callback.
    RunCalc.vDoneFunPtr = New ModuleFun2.OneFunPtr(AddressOf OptDone)

    Call vMain.AddMatrix(minVar(0), "vmin")
    Call vMain.AddMatrix(minVar(1), "vmax")
    RunCalc.RichTextBox_code.Text = sBuilder.ToString()
    RunCalc.ComboBox_VarSize.Enabled = False
    RunCalc.setForm(vMain)
    RunCalc.ColorCode()
    RunCalc.Show()

    RunCalc.ComboBox_VarSize.Text = varSize.ToString()
    RunCalc.ComboBox_MaxVar.Text = "vmax"
    RunCalc.ComboBox_MinVar.Text = "vmin"
  End Sub

  ''' <summary>
  ''' Recomputes the error with the parameters that RunEnd last wrote into poly_, then refreshes the
  ''' formula and the plot.
  ''' </summary>
  Private Sub OptDone()
    Dim str2 As String = "<div style=""MARGIN:0cm 0cm 0pt;FONT-FAMILY:" & Me.Font.Name & ";FONT-SIZE:14.5pt;""><meta http-equiv=""content-type"" content=""text/html;charset=gbk""/><P>"
    poly_.CalcError()
    WebBrowser_web.DocumentText = ConstLatexLink & str2 & "$$" & poly_.GetResult & "$$</div>"

    NewPlot()
    MessageBox.Show("优化完毕")
  End Sub

  Private Sub 复制ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 复制ToolStripMenuItem.Click
    RichTextBox_b.Copy()
  End Sub

  Private Sub 粘贴ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 粘贴ToolStripMenuItem.Click
    RichTextBox_b.Paste()
  End Sub

  Private Sub 全选ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 全选ToolStripMenuItem.Click
    RichTextBox_b.SelectAll()
  End Sub

  Private Sub 剪切ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 剪切ToolStripMenuItem.Click
    RichTextBox_b.Cut()
  End Sub

  Private Sub 清空ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 清空ToolStripMenuItem.Click
    ListView_Fixed.Items.Clear()
  End Sub

  Private Sub 删除ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 删除ToolStripMenuItem.Click
    ' Removes the selected rows, then renumbers column 0 from 1, so removing row 2 of 3 leaves 1
    ' and 2.
    If ListView_Fixed.Items.Count = 0 OrElse ListView_Fixed.SelectedItems.Count = 0 Then Exit Sub

    For Each itm As ListViewItem In ListView_Fixed.SelectedItems
      itm.Remove()
    Next

    Dim nID As Integer = 0
    For Each itm As ListViewItem In ListView_Fixed.Items
      nID += 1
      itm.Text = nID.ToString
    Next
  End Sub

  ''' <summary>
  ''' Expects "order,x,value". The order must be within 1e-12 of a whole number and at least 0, so
  ''' "2,0.5,0" adds order 2 at x 0.5 with value 0. Any other parse failure falls through to the
  ''' format error at the end.
  ''' </summary>
  Private Sub 添加ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 添加ToolStripMenuItem.Click
    Dim st As String = InputBox("阶数,自变量值,求导值", "", "").Replace(" ", "")
    Try
      st = StrConv(st, VbStrConv.Narrow)
    Catch ee As Exception
    End Try

    If st = "" Then Exit Sub
    Dim strArry() As String = st.Split(",")

    Dim M1 As Double
    If (strArry.Length = 3) AndAlso Double.TryParse(strArry(0), M1) Then
      Dim nn As Integer = CInt(M1)
      If Math.Abs(nn - M1) < 0.000000000001 Then
        If nn < 0 Then
          MessageBox.Show("第1个参数必须为大于等于0的整数")
          Exit Sub
        End If

        Dim v1 As Double, v2 As Double
        If (Double.TryParse(strArry(1), v1) And Double.TryParse(strArry(2), v2)) Then
          Dim item As New ListViewItem((ListView_Fixed.Items.Count + 1).ToString)
          item.SubItems.Add(nn.ToString)
          item.SubItems.Add(v1.ToString)
          item.SubItems.Add(v2.ToString)
          ListView_Fixed.Items.Add(item)
          item.Selected = True
          ListView_Fixed.Focus()
          Exit Sub
        End If
      Else
        MessageBox.Show("第1个参数必须为整数")
        Exit Sub
      End If
    End If

    MessageBox.Show("输入格式有误")
  End Sub
End Class
