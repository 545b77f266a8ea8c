''' <summary>
''' Lets the user pick a fitting model, previews its formula as LaTeX in a WebBrowser, and runs it
''' on a matrix variable taken from the main window. The models are a vibration/multi-peak
''' optimisation, an ellipse fit and an ellipsoid fit. Load fills the variable list and starts a
''' one-shot timer that triggers the first preview. The type handler sets which controls are
''' enabled, the preview and the tip text, and the Run button checks the column count before
''' dispatching to a solver routine. The vibration path builds a native-backed object and publishes
''' vmin, vmax and a0 to the main window. It then opens a solver window whose generated script
''' refers to that object by pointer, and OptDone shows the result; freeObject decides when that
''' object is closed.
''' </summary>
Public Class FormOptFun
    ''' <summary>
    ''' One-shot timer that delays the first real preview until after Load has finished.
    ''' </summary>
    Dim time_ As New Timer
    ''' <summary>
    ''' Preview-only object used to render the current model formula. It also acts as a readiness
    ''' flag: every change handler returns while it is Nothing, which holds during Load until it is
    ''' created at the end.
    ''' </summary>
    Dim obj0_ As ModuleExportClass.ClassByOptFunForVibration = Nothing
    ''' <summary>
    ''' Object for the current vibration run; its native pointer is embedded in the solver script,
    ''' so its lifetime is governed by freeObject.
    ''' </summary>
    Dim obj_ As ModuleExportClass.ClassByOptFunForVibration = Nothing
    Dim objIsSave_ As Boolean = False
    ''' <summary>
    ''' Most recent solver window; freeObject checks it to decide whether closing obj_ must wait.
    ''' </summary>
    Dim solver_ As FormRCSolver = Nothing
    ''' <summary>
    ''' HTML prefix built in Load; each preview appends "$$formula$$" and closes the div.
    ''' </summary>
    Dim gCode_ As String
    ''' <summary>
    ''' Model index the caller wants preselected; it must be set before the form is shown.
    ''' </summary>
    Public vSelectIndex As Integer = 0
    ''' <summary>
    ''' Must be assigned before Load, which reads its Icon and Math1 list.
    ''' </summary>
    Public vMain As FormNumber
    Private Sub FormOptFun_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Size is 86% by 90% of the working area, and the next lines centre it; for example, a
        ' 1920 px wide area gives width 1651.
        Me.Width = My.Computer.Screen.WorkingArea.Width * 0.86
        Me.Height = My.Computer.Screen.WorkingArea.Height * 0.9
        '设置位置
        Me.Left = (My.Computer.Screen.WorkingArea.Width - Me.Width) / 2
        Me.Top = (My.Computer.Screen.WorkingArea.Height - Me.Height) / 2

        gCode_ = "<div style=""MARGIN:0cm 0cm 0pt;" &
                 "FONT-FAMILY:" & Me.Font.Name & ";FONT-SIZE:14.5pt;" & """>" &
                 "<meta http-equiv=""content-type"" content=""text/html;charset=gbk""/>" & "<P>"

        Me.Icon = vMain.Icon

        '加载变量
        For Each p1 In vMain.Math1
            ' Any variable named ans, in any letter case, is left out of the data list.
            If p1.Name.ToLower = "ans" Then
                Continue For
            End If
            ComboBox_xy.Items.Add(p1.Name)
        Next
        If ComboBox_xy.Items.Count <> 0 Then
            ComboBox_xy.SelectedIndex = 0
        End If

        ' Both index changes reach the type handler, but it returns at once because obj0_ is still
        ' Nothing here.
        ComboBox_Type.SelectedIndex = 0
        ' After 100 ms the Tick handler calls LoadTime, which renders the first preview once obj0_
        ' exists.
        time_.Interval = 100
        time_.Enabled = True
        ComboBox_Type.SelectedIndex = vSelectIndex

        ' Creating obj0_ last is what enables the change handlers.
        obj0_ = New ModuleExportClass.ClassByOptFunForVibration
        AddHandler time_.Tick, Sub() LoadTime()
    End Sub
    Private Sub LoadTime()
        ' Disabled first so the tick acts only once.
        time_.Enabled = False
        ComboBox_Type_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    Private Sub ComboBox_Type_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_Type.SelectedIndexChanged
        If obj0_ Is Nothing Then
            Return
        End If

        ' Leaving index 0 releases any run object; staying on or returning to index 0 keeps it.
        If ComboBox_Type.SelectedIndex <> 0 Then
            freeObject()
        End If

        ' Index 1 opens a separate window and snaps back to 0. That assignment re-enters this
        ' handler, which renders the vibration preview before this call returns.
        If ComboBox_Type.SelectedIndex = 1 Then
            Dim f As New FormPiecewisePolynomial
            f.vMain = vMain
            f.Show()
            ComboBox_Type.SelectedIndex = 0
            Return
        ElseIf ComboBox_Type.SelectedIndex = 0 Then
            CheckBox_Const.Enabled = True
            NumericUpDown_n1.Enabled = True
            NumericUpDown_n2.Enabled = True
            NumericUpDown_n3.Enabled = True
            NumericUpDown_n4.Enabled = True
            NumericUpDown_n5.Enabled = True
            NumericUpDown_n6.Enabled = True
        ElseIf ComboBox_Type.SelectedIndex = 2 Or ComboBox_Type.SelectedIndex = 3 Then
            CheckBox_Const.Enabled = False
            NumericUpDown_n1.Enabled = False
            NumericUpDown_n2.Enabled = False
            NumericUpDown_n3.Enabled = False
            NumericUpDown_n4.Enabled = False
            NumericUpDown_n5.Enabled = False
            NumericUpDown_n6.Enabled = False
        End If

        Select Case ComboBox_Type.SelectedIndex
            Case 0
                ' The Decimal control values are converted to Integer implicitly.
                Dim n1 As Integer = NumericUpDown_n1.Value
                Dim n2 As Integer = NumericUpDown_n2.Value
                Dim n3 As Integer = NumericUpDown_n3.Value
                Dim n4 As Integer = NumericUpDown_n4.Value
                Dim n5 As Integer = NumericUpDown_n5.Value
                Dim n6 As Integer = NumericUpDown_n6.Value
                ' Re-initialised with the current term counts so the rendered formula matches the
                ' controls.
                obj0_.Init(n1, n2, n3, n4, n5, n6)
                obj0_.SetConst(CheckBox_Const.Checked)
                WebBrowser1.DocumentText = ModuleFun.ConstLatexLink + gCode_ + "$$" +
                                           obj0_.GetCurrentInfo + "$$" + "</div>"
                ' This text doubles as input: GetPeakCenterRange parses lines like c[1]:-100,100
                ' from it. The defaults start with // and are ignored until the user removes that
                ' prefix.
                RichTextBox_tip.Text = "(1)数据变量第1列为t,数据变量第2列为x(t),如果需要设置权重则第3列为权重系数." & vbNewLine +
                                       "(2)这个模型包含常规的振动模型以及两个峰值模型." & vbNewLine +
                                       "(3)对于多峰模型可以设置中心变量(c,u,s)优化范围:" & vbNewLine +
                                       "//c[1]:-100,100" & vbNewLine +
                                       "//c[2]:-100,100" & vbNewLine +
                                       "//u[1]:-100,100" & vbNewLine +
                                       "//u[2]:-100,100" & vbNewLine +
                                       "//s[1]:-100,100" & vbNewLine +
                                       "//s[2]:-100,100"
            Case 2
                WebBrowser1.DocumentText = ModuleFun.ConstLatexLink + gCode_ + "$$" +
                                           GetEllipseModel() + "$$" + "</div>"
                RichTextBox_tip.Text = "(1)数据变量第1列为x,第2列为y." & vbNewLine +
                                       "(2).本功能使用EllipseFit、EllipseNorm函数进行求解."

            Case 3
                WebBrowser1.DocumentText = ModuleFun.ConstLatexLink + gCode_ + "$$" +
                                           GetEllipsoidModel() + "$$" + "</div>"
                RichTextBox_tip.Text = "(1)数据变量第1列为x,第2列为y,第3列为z." & vbNewLine +
                                       "(2).本功能使用EllipsoidFit、EllipsoidNorm函数进行求解."
            Case Else
                WebBrowser1.DocumentText = ""
                RichTextBox_tip.Text = "当前不支持"
        End Select
    End Sub

    Private Sub FormOptFun_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Redraws the preview after a resize.
        WebBrowser1.Refresh()
    End Sub

    Private Sub Button_run_Click(sender As Object, e As EventArgs) Handles Button_run.Click
        ' The name is lowercased and stripped of spaces before lookup, so " XY " finds xy.
        Dim xyName As String = ComboBox_xy.Text.ToLower.Replace(" ", "")
        Dim xy As Matrix
        If xyName = "" Then
            MessageBox.Show("[数据]没有设置")
            Return
        Else
            Dim index As Integer = vMain.GetMathIndex(xyName)
            If index = -1 Then
                MessageBox.Show("[数据]变量无法识别")
                Return
            End If
            xy = vMain.Math1(index)
        End If

        Select Case ComboBox_Type.SelectedIndex
            Case 0
                ' K1 is two-dimensional, so Length divided by the row count gives the column
                ' count; for example, 50 rows with Length 150 means 3 columns, which passes.
                If xy.K1.GetLength(0) * 2 <> xy.K1.Length And xy.K1.GetLength(0) * 3 <> xy.K1.Length Then
                    MessageBox.Show("[数据]变量列数不为2或者3")
                    Return
                End If
                OptFunForVibration(xy)
            Case 2
                ' The ellipse fit needs exactly x and y columns.
                If xy.K1.Length <> xy.K1.GetLength(0) * 2 Then
                    MessageBox.Show("[数据]变量列数不为2")
                    Return
                End If
                SolveForEllipse(xy)
            Case 3
                If xy.K1.Length <> xy.K1.GetLength(0) * 3 Then
                    MessageBox.Show("[数据]变量列数不为3")
                    Return
                End If
                SolveForEllipsoid(xy)
        End Select

    End Sub
    ''' <summary>
    ''' Ownership rule: once exported (objIsSave_), obj_ belongs to the main window and is not
    ''' closed here; only the flag is reset. Otherwise the object is closed before the reference is
    ''' dropped, or when the solver window still open for it closes.
    ''' </summary>
    Private Sub freeObject()
        If obj_ Is Nothing Then
            Return
        End If
        If objIsSave_ = False Then
            ' While the solver window is still open its script may still use the pointer, so
            ' closing is deferred to that window's FormClosed. The local copy is needed because
            ' obj_ is cleared below.
            If solver_ IsNot Nothing AndAlso Not solver_.IsDisposed Then
                Dim old = obj_
                AddHandler solver_.FormClosed, Sub() old.Close()
            Else
                obj_.Close()
            End If
        Else
            ' Exported objects belong to the main window, so only the flag is reset and the object
            ' is left open.
            objIsSave_ = False
        End If

        obj_ = Nothing
    End Sub

    ''' <summary>
    ''' Reads name[i]:min,max lines from the tip text into parallel arrays of index, min and max,
    ''' and returns whether any were found.
    ''' </summary>
    Private Function GetPeakCenterRange(ByRef cMin() As Double, ByRef cMax() As Double, ByRef cIndex() As Integer, ByVal name As String) As Boolean
        Dim tip As String = RichTextBox_tip.Text
        Dim reg As System.Text.RegularExpressions.Regex
        ' Removes everything from // to the end of each line (. does not match a newline), so
        ' commented default lines never match.
        reg = New System.Text.RegularExpressions.Regex("//.+")
        tip = reg.Replace(tip, "")
        ' Spaces are removed so "c[1] : -5, 5" still matches.
        tip = tip.Replace(" ", "")

        Dim dic As New Dictionary(Of Integer, Double())
        Dim regI As New System.Text.RegularExpressions.Regex("(?<=\[)\d+")
        ' \b stops the name matching inside a longer word; for example, "cc[1]" is not read as c.
        reg = New System.Text.RegularExpressions.Regex("\b" + name + "\[\d+\]:.+")
        Dim min As Double
        Dim max As Double
        For Each p1 As System.Text.RegularExpressions.Match In reg.Matches(tip)
            Dim I As Integer = regI.Match(p1.Value).Value
            ' Indices below 1 are skipped, and for a repeated index the first line wins.
            If I < 1 Or dic.ContainsKey(I) Then
                Continue For
            End If

            ' IndexOf is zero-based and Mid is one-based. For "c[1]:-5,5" the colon is at 4, so j
            ' is 5 and Mid returns "-5,5" starting at position 6.
            Dim j = p1.Value.IndexOf(":") + 1
            Dim s = Mid(p1.Value, j + 1, p1.Value.Length - j).Split(",")
            ' Exactly two comma-separated numbers are required, otherwise the line is ignored.
            If s.Length <> 2 Then
                Continue For
            End If
            If Double.TryParse(s(0), min) = False Then
                Continue For
            End If
            If Double.TryParse(s(1), max) = False Then
                Continue For
            End If

            ' Reversed bounds are swapped; "5,-5" is stored as -5,5.
            If min > max Then
                Dim temp = min
                min = max
                max = temp
            End If
            dic.Add(I, New Double() {min, max})
        Next

        ' The caller's arrays are resized only when at least one entry parsed; otherwise they are
        ' left untouched and False is returned.
        If dic.Count <> 0 Then
            Dim index As Integer = dic.Count - 1
            ReDim cMin(index)
            ReDim cMax(index)
            ReDim cIndex(index)

            index = 0
            For Each p In dic
                cIndex(index) = p.Key
                cMin(index) = p.Value(0)
                cMax(index) = p.Value(1)
                index += 1
            Next
        End If

        Return dic.Count <> 0
    End Function
    Private Sub OptFunForVibration(ByRef xy As Matrix)
        ' Releases the previous run object before creating its replacement.
        freeObject()
        Dim n1 As Integer = NumericUpDown_n1.Value
        Dim n2 As Integer = NumericUpDown_n2.Value
        Dim n3 As Integer = NumericUpDown_n3.Value
        Dim n4 As Integer = NumericUpDown_n4.Value
        Dim n5 As Integer = NumericUpDown_n5.Value
        Dim n6 As Integer = NumericUpDown_n6.Value
        Dim vmin(0) As Double
        Dim vmax(0) As Double
        Dim cMin(0) As Double
        Dim cMax(0) As Double
        Dim a0(0) As Double
        Dim cIndex(0) As Integer

        obj_ = New ModuleExportClass.ClassByOptFunForVibration
        obj_.Init(n1, n2, n3, n4, n5, n6)
        ' Selector 0, 1 and 2 apply the ranges to c, u and s. The same arrays are reused because
        ' each successful parse ReDims them.
        If GetPeakCenterRange(cMin, cMax, cIndex, "c") = True Then
            obj_.SetOptVarRange(cMin, cMax, cIndex, 0)
        End If
        If GetPeakCenterRange(cMin, cMax, cIndex, "u") = True Then
            obj_.SetOptVarRange(cMin, cMax, cIndex, 1)
        End If
        If GetPeakCenterRange(cMin, cMax, cIndex, "s") = True Then
            obj_.SetOptVarRange(cMin, cMax, cIndex, 2)
        End If

        ' After the data is set and AutoRange runs, the range and initial vector are read back.
        ' They are stored in the main window as vmin, vmax and a0, the names the solver boxes are
        ' given below.
        obj_.SetData(xy.K1)
        obj_.AutoRange()
        obj_.GetRange(vmin, vmax)
        a0 = obj_.GetInitOptVar()

        vMain.AddMatrix(vmin, "vmin")
        vMain.AddMatrix(vmax, "vmax")
        vMain.AddMatrix(a0, "a0")

        ' TargetFun scores a candidate vector with CalcError. RunStart wraps the already built
        ' object by its pointer, so the script evaluates obj_ itself, and RunEnd evaluates the
        ' final vector once more.
        Dim str As New System.Text.StringBuilder
        str.AppendLine("Public Function TargetFun(ByRef var() As Double, ByRef obj As List(Of Object)) As Double")
        str.AppendLine("  Return obj(0).CalcError(var)")
        str.AppendLine("End Function")
        str.AppendLine("")
        str.AppendLine("Public Sub RunStart(ByRef obj As List(Of Object))")
        str.AppendLine("  obj.add(New ClassByOptFunForVibration(" + obj_.GetPtr().ToString + "))")
        str.AppendLine("End Sub")
        str.AppendLine("")
        str.AppendLine("Public Sub RunEnd(ByVal er As Double, ByRef var() As Double, ByRef obj As List(Of Object))")
        str.AppendLine("  obj(0).CalcError(var)")
        str.AppendLine("End Sub")
        Dim f As New FormRCSolver
        solver_ = f
        f.setForm(vMain)
        Dim varSize As Integer = obj_.GetVarSize()
        ' The solver calls OptDone when it finishes.
        f.vDoneFunPtr = New ModuleFun2.OneFunPtr(AddressOf OptDone)

        f.RichTextBox_code.Text = str.ToString
        ' The variable count is fixed to what the object reports and cannot be edited.
        f.ComboBox_VarSize.Enabled = False

        f.setForm(vMain)
        f.ColorCode()
        f.Show()
        f.ComboBox_VarSize.Text = varSize.ToString
        f.ComboBox_MaxVar.Text = "vmax"
        f.ComboBox_MinVar.Text = "vmin"
        f.ComboBox_initValue.Text = "a0"
    End Sub
    Private Sub OptDone()
        ' obj_ may have been released by a model switch or a new run while the solver was working.
        If obj_ Is Nothing Then
            Return
        End If
        Dim str = obj_.GetResult
        ModuleExportFun.ShowLatex(str, "2D振动-多峰模型")
    End Sub

    Private Sub CheckBox_Const_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_Const.CheckedChanged
        If obj0_ Is Nothing Then
            Return
        End If
        ' Rebuilds the preview so the constant-term choice is reflected.
        ComboBox_Type_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    Private Sub NumericUpDown_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_n5.ValueChanged, NumericUpDown_n4.ValueChanged, NumericUpDown_n3.ValueChanged, NumericUpDown_n2.ValueChanged, NumericUpDown_n1.ValueChanged, NumericUpDown_n6.ValueChanged
        If obj0_ Is Nothing Then
            Return
        End If
        ' Re-initialises the preview object with the new counts; the type handler then
        ' re-initialises it again and renders it.
        obj0_.Init(Convert.ToInt32(NumericUpDown_n1.Value),
                Convert.ToInt32(NumericUpDown_n2.Value),
                Convert.ToInt32(NumericUpDown_n3.Value),
                Convert.ToInt32(NumericUpDown_n4.Value),
                Convert.ToInt32(NumericUpDown_n5.Value),
                Convert.ToInt32(NumericUpDown_n6.Value)
                )
        ComboBox_Type_SelectedIndexChanged(Nothing, Nothing)
    End Sub
    Private Function GetEllipseModel() As String
        Return "\begin{aligned}非标准椭圆&:s_1x^2+s_2y^2+2s_3xy+2s_4x+2s_5y+s_6=0\\\\" &
               "标准椭圆&:\dfrac{x^2}{a^2}+\dfrac{y^2}{b^2}=1\end{aligned}"
    End Function
    Private Function GetEllipsoidModel() As String
        Return "\begin{aligned}非标准椭球&:s_1x^2+s_2y^2+s_3z^2+2s_4xy+2s_5xz+2s_6yz+2s_7x+2s_8y+2s_9z+s_{10}=0\\\\" &
               "标准椭球&:\dfrac{x^2}{a^2}+\dfrac{y^2}{b^2}+\dfrac{z^2}{c^2}=1\end{aligned}"
    End Function
    Private Sub SolveForEllipse(ByRef p As Matrix)
        Dim x(0) As Double
        Dim y(0) As Double
        ' Row count is Length / 2; Length 20 gives n = 9, meaning 10 points.
        Dim n As Integer = p.K1.Length / 2 - 1
        ReDim x(n)
        ReDim y(n)
        For i = 0 To n
            x(i) = p.K1(i, 0)
            y(i) = p.K1(i, 1)
        Next

        Dim s(5) As Double
        ' Each array is passed by its first element together with the point count, and the
        ' coefficients are written into s. The returned value is shown as the sum of squared
        ' errors.
        Dim err = data_fitEllipse(x(0), y(0), x.Length, s(0))
        Dim model(1, 1) As Double
        Dim offsets(1, 0) As Double
        Dim k(1) As Double

        ' A flag of 0 means no standard form exists; k then receives the semi-axes a and b.
        Dim flag = data_normEllipse(s(0), model(0, 0), offsets(0, 0), k(0))
        ' The fit gives x^2, xy, y^2, x, y, 1; the model shown is s1x^2+s2y^2+2s3xy+2s4x+2s5y+s6.
        s = {s(0), s(2), s(1) / 2, s(3) / 2, s(4) / 2, s(5)}

        Dim str As New System.Text.StringBuilder
        Dim v As New System.Text.StringBuilder

        str.AppendLine("\begin{aligned}")
        str.AppendLine("误差平方和&:" & DoubleToLatex(err) & "\\\\")

        str.AppendLine("非标准椭圆&:\begin{cases}")
        str.AppendLine("模型&:s_1x^2+s_2y^2+2s_3xy+2s_4x+2s_5y+s_6=0\\\\")
        str.AppendLine("系数&:\begin{cases}")
        str.AppendLine("s_1&=" & DoubleToLatex(s(0)))
        v.AppendLine("s1 = " & s(0).ToString)
        ' Rows after the first get a leading \\ LaTeX line break. The plain-text copy in v goes to
        ' the tip box.
        For i = 1 To s.Length - 1
            v.AppendLine("s" & (i + 1).ToString & " = " & s(i).ToString)
            str.AppendLine("\\s_" & (i + 1).ToString & "&=" & DoubleToLatex(s(i)))
        Next
        str.AppendLine("\end{cases}\end{cases}\\\\")

        str.Append("标准椭圆&:")
        If flag = 0 Then
            str.AppendLine("无法标准化")
        Else
            str.AppendLine("\begin{cases}")
            str.AppendLine("模型&:\dfrac{x^2}{a^2}+\dfrac{y^2}{b^2}=1\\\\")
            str.AppendLine("系数&:\begin{cases}")
            str.AppendLine("a&=" & DoubleToLatex(k(0)))
            str.AppendLine("\\b&=" & DoubleToLatex(k(1)))
            str.AppendLine("\end{cases}\end{cases}")
            v.AppendLine("a = " & k(0).ToString)
            v.AppendLine("b = " & k(1).ToString)
        End If
        str.AppendLine("\end{aligned}")

        ' The tip box now shows plain-text results, replacing any peak-range lines until the model
        ' is changed.
        RichTextBox_tip.Text = v.ToString
        WebBrowser1.DocumentText = ModuleFun.ConstLatexLink + gCode_ + "$$" +
                                           str.ToString + "$$" + "</div>"
    End Sub
    Private Sub SolveForEllipsoid(ByRef p As Matrix)
        Dim x(0) As Double
        Dim y(0) As Double
        Dim z(0) As Double
        ' Row count is Length / 3; Length 30 gives 10 points.
        Dim n As Integer = p.K1.Length / 3 - 1
        ReDim x(n)
        ReDim y(n)
        ReDim z(n)
        For i = 0 To n
            x(i) = p.K1(i, 0)
            y(i) = p.K1(i, 1)
            z(i) = p.K1(i, 2)
        Next

        Dim s(9) As Double
        Dim err = data_fitEllipsoid(x(0), y(0), z(0), x.Length, s(0))
        Dim model(2, 2) As Double
        Dim offsets(2) As Double
        Dim k(2) As Double

        ' Unlike the ellipse path, the coefficients are displayed in the order the fit returns
        ' them, with no halving or reordering.
        Dim flag = data_normEllipsoid(s(0), model(0, 0), offsets(0), k(0))

        Dim str As New System.Text.StringBuilder
        Dim v As New System.Text.StringBuilder

        str.AppendLine("\begin{aligned}")
        str.AppendLine("误差平方和&:" & DoubleToLatex(err) & "\\\\")

        str.AppendLine("非标准椭球&:\begin{cases}")
        str.AppendLine("模型&:s_1x^2+s_2y^2+s_3z^2+2s_4xy+2s_5xz+2s_6yz+2s_7x+2s_8y+2s_9z+s_{10}=0\\\\")
        str.AppendLine("系数&:\begin{cases}")
        str.AppendLine("s_1&=" & DoubleToLatex(s(0)))
        v.AppendLine("s1 = " & s(0).ToString)
        For i = 1 To s.Length - 1
            v.AppendLine("s" & (i + 1).ToString & " = " & s(i).ToString)
            ' The subscript is braced because s_{10} has two digits.
            str.AppendLine("\\s_{" & (i + 1).ToString & "}&=" & DoubleToLatex(s(i)))
        Next
        str.AppendLine("\end{cases}\end{cases}\\\\")

        str.Append("标准椭球&:")
        If flag = 0 Then
            str.AppendLine("无法标准化")
        Else
            str.AppendLine("\begin{cases}")
            str.AppendLine("模型&:\dfrac{x^2}{a^2}+\dfrac{y^2}{b^2}+\dfrac{z^2}{c^2}=1\\\\")
            str.AppendLine("系数&:\begin{cases}")
            str.AppendLine("a&=" & DoubleToLatex(k(0)))
            str.AppendLine("\\b&=" & DoubleToLatex(k(1)))
            str.AppendLine("\\c&=" & DoubleToLatex(k(2)))
            str.AppendLine("\end{cases}\end{cases}")
            v.AppendLine("a = " & k(0).ToString)
            v.AppendLine("b = " & k(1).ToString)
            v.AppendLine("c = " & k(2).ToString)
        End If
        str.AppendLine("\end{aligned}")

        RichTextBox_tip.Text = v.ToString
        WebBrowser1.DocumentText = ModuleFun.ConstLatexLink + gCode_ + "$$" +
                                           str.ToString + "$$" + "</div>"
    End Sub

    Private Sub 全选ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 全选ToolStripMenuItem.Click
        ' Context-menu action that selects the whole tip text.
        RichTextBox_tip.SelectAll()
    End Sub

    Private Sub 复制ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 复制ToolStripMenuItem.Click
        ' Copies the current selection of the tip box.
        RichTextBox_tip.Copy()

    End Sub

    Private Sub Button_导出_Click(sender As Object, e As EventArgs) Handles Button_导出.Click
        ' Export only works after a vibration run has created obj_.
        If obj_ Is Nothing Or vMain Is Nothing Then
            Return
        End If

        ' Setting the flag first means freeObject will later drop the reference without closing
        ' the object now held by the main window.
        objIsSave_ = True
        vMain.SaveObject("obj", obj_)

        MessageBox.Show("已经将对象导出到主程序窗口界面,对象名称为:obj")
    End Sub
End Class
