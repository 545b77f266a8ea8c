''' <summary>
''' The optimisation, fitting and planning windows, opened from the main window's toolbar and
''' menus, filled with a small problem and run with their own buttons.
''' </summary>
Public Class OptimisationWindowTests
    ''' <summary>Pumps the window messages until done() holds, for at most ten seconds.</summary>
    Private Shared Sub WaitFor(done As Func(Of Boolean))
        Dim sw = Diagnostics.Stopwatch.StartNew
        Do Until done()
            Assert.True(sw.ElapsedMilliseconds < 30000, "timed out")
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>
    ''' Stops a heuristic run and closes its window once the run has ended (closing it while a run
    ''' ends would wait on the window's own thread).
    ''' </summary>
    Private Shared Sub StopAndClose(s As Global.plugin.FormRCSolver)
        s.Button_stop.PerformClick()
        Dim sw = Diagnostics.Stopwatch.StartNew
        Do Until s.RichTextBox_Result.Text.Contains("最佳解") OrElse sw.ElapsedMilliseconds > 30000
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        s.Close()
    End Sub

    <Fact>
    Public Sub HeuristicOptimiserMinimisesTypedObjective()
        Dim f = Cmd.Open(Of Global.plugin.FormRCSolver)(Cmd.Main().ToolStripButton_randSolver)
        Try
            f.RichTextBox_code.Text = "Public Function TargetFun(ByRef x() As Double, ByRef obj As List(Of Object)) As Double" & vbLf &
                "  Return (x(0) - 1) ^ 2 + (x(1) + 2) ^ 2 + 3" & vbLf & "End Function"
            f.ComboBox_VarSize.Text = "2"
            f.ComboBox_MaxVar.Text = "10"
            f.ComboBox_MinVar.Text = "-10"
            f.ComboBox_initValue.Text = "..."
            f.ComboBox_runNum.Text = "1"
            f.ComboBox_IterCount.Text = "300"
            f.ComboBox_StopError.Text = "-1e300"
            f.ComboBox_saveVar.Text = "rcx"
            f.ComboBox_saveError.Text = "rce"
            ' A population below 3 is refused.
            f.ComboBox_Population.Text = "2"
            Using d As New Dialogs
                f.Button_calc.PerformClick()
                WaitFor(Function() d.Texts.Count > 0)
                Assert.Equal("警告: [种群数量]范围有误", d.Texts(0))
            End Using
            f.ComboBox_Population.Text = "30"
            ' A local iteration count beyond the Integer range is refused, not an overflow.
            f.ComboBox_localIter.Text = "1e10"
            Using d As New Dialogs
                f.Button_calc.PerformClick()
                WaitFor(Function() d.Texts.Count > 0)
                Assert.Equal("警告: 参数[局部终止]有误", d.Texts(0))
            End Using
            f.ComboBox_localIter.Text = "200"
            f.Button_calc.PerformClick()
            WaitFor(Function() f.RichTextBox_Result.Text.Contains("最佳解"))
            ' The minimum of (x-1)^2 + (y+2)^2 + 3 is 3 at (1, -2).
            Assert.Equal(3.0, Cmd.Matrix("rce")(0, 0), 6)
            Dim x = Cmd.Matrix("rcx")
            Assert.Equal(1.0, x(0, 0), 3)
            Assert.Equal(-2.0, x(0, 1), 3)
        Finally
            StopAndClose(f)
        End Try
    End Sub

    <Fact>
    Public Sub CallFromAnotherProgramWritesBestPoint()
        ' plugin.exe @call.txt: the call file names the data (rows: start point, upper and lower
        ' bounds), the folder for res.txt and the objective's code file, a line each (CR LF).
        Dim d = IO.Path.Combine(IO.Path.GetTempPath, "rccall" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(d)
        IO.File.WriteAllText(d & "/v.txt", "0.5,0.5" & vbLf & "10,10" & vbLf & "-10,-10")
        IO.File.WriteAllText(d & "/c.txt", "Public Function TargetFun(ByRef x() As Double, ByRef obj As List(Of Object)) As Double" & vbLf &
            "  Return (x(0) - 2) ^ 2 + (x(1) - 3) ^ 2 + 1" & vbLf & "End Function")
        IO.File.WriteAllText(d & "/call.txt", "var:" & d & "/v.txt" & vbCrLf & "xyz:" & d & "/v.txt" & vbCrLf & "out:" & d & vbCrLf & "title:call" & vbCrLf & "code:" & d & "/c.txt" & vbCrLf)
        Dim m As New Global.plugin.FormNumber
        m.Show()
        Application.DoEvents()
        ' FormNumber_Load hands the command line after "@" to this method.
        GetType(Global.plugin.FormNumber).GetMethod("ExternalProgramCallOptimizer", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(m, {d & "/call.txt"})
        Dim f = Application.OpenForms.OfType(Of Global.plugin.FormRCSolver).Last
        Try
            Assert.Equal({"call", "2", "maxa", "mina", "a0"}, {f.Text, f.ComboBox_VarSize.Text, f.ComboBox_MaxVar.Text, f.ComboBox_MinVar.Text, f.ComboBox_initValue.Text})
            Assert.Contains("(x(1) - 3) ^ 2", f.RichTextBox_code.Text)
            For Each v In {"a0", "maxa", "mina"}
                Assert.Equal(2, m.Math1(m.GetMathIndex(v)).K1.Length)
            Next
            Assert.Equal(-10.0, m.Math1(m.GetMathIndex("mina")).K1(0, 1))
            f.ComboBox_runNum.Text = "1"
            f.ComboBox_IterCount.Text = "300"
            f.Button_calc.PerformClick()
            WaitFor(Function() m.IsDisposed)
            Dim r = IO.File.ReadAllText(d & "/res.txt").Split(","c).Select(Function(t) Double.Parse(t, Globalization.CultureInfo.InvariantCulture)).ToArray
            Assert.Equal(2.0, r(0), 3)
            Assert.Equal(3.0, r(1), 3)
            Assert.Equal(1.0, r(2), 6)
        Finally
            StopAndClose(f)
            IO.Directory.Delete(d, True)
        End Try
    End Sub

    Private Shared Function Solve(code As String) As String
        Dim f = Cmd.Open(Of Global.plugin.FormProg)(Cmd.Main().ToolStripButton_Prog)
        Try
            f.RichTextBox_Code.Text = code
            f.Button_Solve.PerformClick()
            Return f.RichTextBox_Res.Text
        Finally
            f.Close()
        End Try
    End Function

    <Fact>
    Public Sub PlanningWindowSolvesLinearProgram()
        ' Max 3x + 2y with x + y <= 4 and x <= 3: the corner x = 3, y = 1 gives 11.
        Dim r = Solve("[FloatVariable]: x, y" & vbLf & "[MaxExpress]: 3*x + 2*y" & vbLf &
                      "[Constraint]: x + y <= 4, x <= 3, x >= 0, y >= 0")
        Assert.Contains("求解成功: MaxExpress = 11", r)
        Assert.Contains("x = 3", r)
        Assert.Contains("y = 1", r)
        ' # is kept for the solver's own marks.
        Assert.Contains("不能出现字符#&", Solve("[FloatVariable]: x" & vbLf & "[MaxExpress]: x#1"))
    End Sub

    <Fact>
    Public Sub PlanningWindowFindsShortestPath()
        ' Path 1 -> 4 over the edges 1-2 (1), 2-4 (5), 1-3 (2), 3-4 (2), 2-3 (2) as a flow of one
        ' unit: the shortest path 1-3-4 has length 4.
        Dim r = Solve("[FloatVariable]: a12, a24, a13, a34, a23" & vbLf &
                      "[MaxExpress]: -(a12 + 5*a24 + 2*a13 + 2*a34 + 2*a23)" & vbLf &
                      "[Constraint]:" & vbLf & "a12 + a13 = 1" & vbLf & "a24 + a34 = 1" & vbLf & "a12 = a24 + a23" & vbLf &
                      "a13 + a23 = a34" & vbLf & "a12 >= 0, a24 >= 0, a13 >= 0, a34 >= 0, a23 >= 0")
        Assert.Contains("求解成功: MaxExpress = -4", r)
        Assert.Contains("a13 = 1", r)
        Assert.Contains("a34 = 1", r)
    End Sub

    <Fact>
    Public Sub PlanningWindowSolvesIntegerProgramAndTour()
        ' Integer and binary variables go to the heuristic optimiser, which the window opens
        ' with the generated objective.
        Dim tour = "[BinaryVariable]: e12, e13, e14, e23, e24, e34" & vbLf &
            "[MaxExpress]: -(e12 + 4*e13 + 3*e14 + 2*e23 + 5*e24 + e34)" & vbLf & "[Constraint]:" & vbLf &
            "e12 + e13 + e14 = 2" & vbLf & "e12 + e23 + e24 = 2" & vbLf & "e13 + e23 + e34 = 2" & vbLf & "e14 + e24 + e34 = 2"
        Dim r = Solve(tour)
        Assert.Contains("开启优化窗口", r)
        Dim f = Application.OpenForms.OfType(Of Global.plugin.FormRCSolver).Last
        Try
            f.ComboBox_runNum.Text = "1"
            f.ComboBox_IterCount.Text = "300"
            f.ComboBox_StopError.Text = "-1e300"
            f.ComboBox_saveVar.Text = "tour"
            f.ComboBox_saveError.Text = "tourlen"
            f.Button_calc.PerformClick()
            WaitFor(Function() f.RichTextBox_Result.Text.Contains("最佳解"))
            ' Of the three tours of four towns, 1-2-3-4-1 is the shortest: 1 + 2 + 1 + 3 = 7.
            Assert.Contains("目标值:-7", f.RichTextBox_Result.Text)
            Assert.Equal({1.0, 0, 1, 1, 0, 1}, Global.plugin.ModuleFun.CopyArry2DTo1D(Cmd.Matrix("tour")))
        Finally
            StopAndClose(f)
        End Try
    End Sub

    <Fact>
    Public Sub ZeroOneProgramSetsVariablesOutsideTheCost()
        ' Min x1 with x2 + x3 + x4 = 2 (and the sum of all four <= 4): x1 stays 0 and two of the
        ' three variables that cost nothing are 1.
        Cmd.Run("lpc=[1,0,0,0]")
        Cmd.Run("lpal=[1,1,1,1]")
        Cmd.Run("lpbl=[4]")
        Cmd.Run("lpae=[0,1,1,1]")
        Cmd.Run("lpbe=[2]")
        Assert.DoesNotContain("当前约束下无解", Cmd.Run("[lpv,lpx]=lineprog01(lpc,lpal,lpbl,lpae,lpbe)"))
        Assert.Equal(0.0, Cmd.Matrix("lpv")(0, 0))
        Dim x = Global.plugin.ModuleFun.CopyArry2DTo1D(Cmd.Matrix("lpx"))
        Assert.Equal(0.0, x(0))
        Assert.Equal(2.0, x(1) + x(2) + x(3))
    End Sub

    <Fact>
    Public Sub RegularOptimiserFitsTypedData()
        Cmd.Run("sfxy=[0,1;1,3;2,5;3,7;4,9]")
        Dim f = Cmd.Open(Of Global.plugin.FormSpecialFit)(Cmd.Main().ToolStripButton_SpecilFit)
        Try
            Using d As New Dialogs
                f.RichTextBox_Code.Text = "Code = {}"
                f.Button_Run.PerformClick()
                WaitFor(Function() d.Texts.Count > 0)
                Assert.EndsWith("没有有效的Parameter定义", d.Texts(0))
            End Using
            ' y = a x + b through the five points of y = 2x + 1.
            f.RichTextBox_Code.Text = "Parameter = {" & vbLf & "sumLoop = 20" & vbLf & "iterLoop = 100" & vbLf &
                "solveType = LM" & vbLf & "varCount = 2" & vbLf & "errorCount = 1" & vbLf & "data = sfxy" & vbLf &
                "varName = sfab" & vbLf & "threadNum = 2" & vbLf & "seedCount = 4" & vbLf & "}" & vbLf & "Code = {" & vbLf &
                "Public Sub ErrorFun(ByRef var() As Double, ByRef data() As Double, ByRef other As Object, ByRef f() As Double)" & vbLf &
                "  f(0) = var(0) * data(0) + var(1) - data(1)" & vbLf & "End Sub" & vbLf & "}"
            f.Button_Run.PerformClick()
            WaitFor(Function() f.RichTextBox_Cout.Text.Contains("最终结果"))
            Dim ab = Cmd.Matrix("sfab")
            ' LM works on the squared residuals (the default target), so it closes in slowly.
            Assert.Equal(2.0, ab(0, 0), 3)
            Assert.Equal(1.0, ab(0, 1), 3)
            ' Dog-Leg with one variable: y = a x + 1.
            f.RichTextBox_Cout.Text = ""
            f.RichTextBox_Code.Text = "Parameter = {" & vbLf & "sumLoop = 20" & vbLf & "iterLoop = 100" & vbLf &
                "solveType = DogLeg" & vbLf & "varCount = 1" & vbLf & "errorCount = 1" & vbLf & "data = sfxy" & vbLf &
                "varName = sfa" & vbLf & "threadNum = 2" & vbLf & "seedCount = 4" & vbLf & "}" & vbLf & "Code = {" & vbLf &
                "Public Sub ErrorFun(ByRef var() As Double, ByRef data() As Double, ByRef other As Object, ByRef f() As Double)" & vbLf &
                "  f(0) = var(0) * data(0) + 1 - data(1)" & vbLf & "End Sub" & vbLf & "}"
            f.Button_Run.PerformClick()
            WaitFor(Function() f.RichTextBox_Cout.Text.Contains("最终结果"))
            Assert.Equal(2.0, Cmd.Matrix("sfa")(0, 0), 3)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub NumericalOptimiserFitsTypedData()
        Cmd.Run("gaxy=[0,1;1,3;2,5;3,7;4,9]")
        ' 数值优化 is hidden at start; its click opens the window as before.
        Dim f = Cmd.Open(Of Global.plugin.FormGAnlinfit)(Cmd.Main().ToolStripButton_优化)
        Try
            f.ComboBox_x_Name.Text = "x,y"
            f.ComboBox_Express.Text = "y=a*x+b"
            f.ComboBox_a_Name.Text = "a,b"
            f.ComboBox_a_Max.Text = "10"
            f.ComboBox_aMin.Text = "-10"
            f.ComboBox_a0.Text = "..."
            f.NumericUpDown_LoopSum.Value = 20
            f.NumericUpDown_Nbird.Value = 10
            Using d As New Dialogs
                f.ComboBox_x.Text = "nosuchdata"
                f.Button_Run.PerformClick()
                f.ComboBox_x.Text = "gaxy"
                f.Button_Run.PerformClick()
                WaitFor(Function() d.Texts.Count > 1)
                Assert.Equal({"出错: 已知变量数据无法识别", "提示: 拟合结束"}, d.Texts)
            End Using
            Dim a0 = CType(f.GetType.GetField("A0", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(f), Double())
            Assert.Equal(2.0, a0(0), 6)
            Assert.Equal(1.0, a0(1), 6)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub SpecialFittingFitsVibration()
        ' x(t) = 2 + 3 sin(pi t / 2) at t = 0 .. 8.
        Cmd.Run("vib=[0,2;1,5;2,2;3,-1;4,2;5,5;6,2;7,-1;8,2]")
        Using d As New Dialogs
            Dim f = Cmd.Open(Of Global.plugin.FormOptFun)(Cmd.Main().多峰拟合ToolStripMenuItem)
            Try
                ' One vibration term and a free constant; no trend and no peaks.
                f.CheckBox_Const.Checked = False
                f.NumericUpDown_n1.Value = 0
                f.NumericUpDown_n2.Value = 1
                f.NumericUpDown_n3.Value = 0
                f.NumericUpDown_n4.Value = 0
                f.NumericUpDown_n5.Value = 0
                f.NumericUpDown_n6.Value = 0
                f.ComboBox_xy.Text = "nosuch"
                f.Button_run.PerformClick()
                WaitFor(Function() d.Texts.Count > 0)
                Assert.EndsWith("[数据]变量无法识别", d.Texts(0))
                f.ComboBox_xy.Text = "vib"
                f.Button_run.PerformClick()
                Dim s = Application.OpenForms.OfType(Of Global.plugin.FormRCSolver).Last
                Try
                    Assert.Equal("4", s.ComboBox_VarSize.Text)
                    s.ComboBox_runNum.Text = "1"
                    s.ComboBox_IterCount.Text = "300"
                    s.ComboBox_StopError.Text = "-1e300"
                    s.ComboBox_saveError.Text = "viberr"
                    s.ComboBox_saveVar.Text = "vibp"
                    s.Button_calc.PerformClick()
                    ' The fitted model shows in its own window at the end.
                    WaitFor(Function() d.Texts.Any(Function(t) t.StartsWith("2D振动-多峰模型")))
                    ' Constant, amplitude and frequency, up to the sign of the amplitude.
                    Assert.True(Cmd.Matrix("viberr")(0, 0) < 0.000001)
                    Dim p = Cmd.Matrix("vibp")
                    Assert.Equal(2.0, p(0, 0), 3)
                    Assert.Equal(3.0, Math.Abs(p(0, 1)), 3)
                    Assert.Equal(Math.PI / 2, p(0, 2), 3)
                Finally
                    StopAndClose(s)
                End Try
            Finally
                f.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub SpecialFittingModelChangedWhileItsSolverIsOpen()
        Cmd.Run("vib=[0,2;1,5;2,2;3,-1;4,2;5,5;6,2;7,-1;8,2]")
        Dim f = Cmd.Open(Of Global.plugin.FormOptFun)(Cmd.Main().多峰拟合ToolStripMenuItem)
        Try
            f.ComboBox_xy.Text = "vib"
            f.Button_run.PerformClick()
            Dim s = Application.OpenForms.OfType(Of Global.plugin.FormRCSolver).Last
            Try
                ' The ellipse model drops the vibration object; the solver's end then calls back.
                f.ComboBox_Type.SelectedIndex = 2
                s.vDoneFunPtr.Invoke()
            Finally
                s.Close()
            End Try
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub EllipseAndEllipsoidFits()
        ' Points of x^2/9 + y^2/4 = 1 and of x^2/9 + y^2/4 + z^2 = 1.
        Cmd.Run("el=[3,0;-3,0;0,2;0,-2;1.8,1.6;-1.8,1.6;1.8,-1.6;-1.8,-1.6]")
        Cmd.Run("eo=[3,0,0;-3,0,0;0,2,0;0,-2,0;0,0,1]")
        Cmd.Run("eo=[eo;0,0,-1;1.8,1.6,0;0,1.2,0.8;1.8,0,-0.8;-1.44,1.28,0.6]")
        Using d As New Dialogs
            Dim f = Cmd.Open(Of Global.plugin.FormOptFun)(Cmd.Main().ToolStripMenuItem13)
            Try
                f.ComboBox_xy.Text = "eo"
                f.Button_run.PerformClick()
                WaitFor(Function() d.Texts.Count > 0)
                Assert.EndsWith("[数据]变量列数不为2", d.Texts(0))
                f.ComboBox_xy.Text = "el"
                f.Button_run.PerformClick()
                ' The semi-axes, in the order of the principal axes the fit finds.
                Dim v = Values(f.RichTextBox_tip.Text)
                Assert.Equal({2.0, 3.0}, {v("a"), v("b")}.OrderBy(Function(k) k).Select(Function(k) Math.Round(k, 6)))
            Finally
                f.Close()
            End Try
            f = Cmd.Open(Of Global.plugin.FormOptFun)(Cmd.Main().ToolStripMenuItem14)
            Try
                f.ComboBox_xy.Text = "eo"
                f.Button_run.PerformClick()
                Dim v = Values(f.RichTextBox_tip.Text)
                Assert.Equal({1.0, 2.0, 3.0}, {v("a"), v("b"), v("c")}.OrderBy(Function(k) k).Select(Function(k) Math.Round(k, 6)))
            Finally
                f.Close()
            End Try
        End Using
    End Sub

    ''' <summary>The "name = value" lines a window shows.</summary>
    Private Shared Function Values(text As String) As Dictionary(Of String, Double)
        Return text.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) l.Split("="c)).
            ToDictionary(Function(p) p(0).Trim, Function(p) Double.Parse(p(1)))
    End Function

    <Fact>
    Public Sub PiecewisePolynomialFitsTypedData()
        ' y = x up to 5, then 10 - x: two lines joined at the breakpoint 5.
        Cmd.Run("ppx=[0;1;2;3;4;5;6;7;8;9]")
        Cmd.Run("ppy=[0;1;2;3;4;5;4;3;2;1]")
        Using d As New Dialogs
            Dim f = Cmd.Open(Of Global.plugin.FormPiecewisePolynomial)(Cmd.Main().分段多项式拟合ToolStripMenuItem)
            Try
                f.ComboBox_x.Text = "ppx"
                f.ComboBox_y.Text = "ppy"
                f.NumericUpDown_n.Value = 1
                f.NumericUpDown_diffN.Value = 0
                f.RichTextBox_b.Text = "5,x"
                f.Button_calc.PerformClick()
                f.RichTextBox_b.Text = "5"
                f.Button_calc.PerformClick()
                WaitFor(Function() d.Texts.Count > 1)
                Assert.EndsWith("】参数有误", d.Texts(0))
                Assert.EndsWith("计算完毕", d.Texts(1))
                Dim poly = CType(f.GetType.GetField("poly_", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(f), Global.plugin.ModuleExportClass.ClassByPiecewisePoly)
                Dim y = poly.CalcY(New Double(,) {{2.5, 7}})
                Assert.Equal(2.5, y(0, 0), 9)
                Assert.Equal(3.0, y(0, 1), 9)
            Finally
                f.Close()
            End Try
        End Using
    End Sub

    ''' <summary>Two residuals, vertex 0's value plus twice the first value of vertex 1, and three times its second.</summary>
    Private Class TwoVertexEdge
        Inherits Global.plugin.BaseEdge_c
        Sub New()
            MyBase.New(2, 2)
        End Sub
        Public Overrides Sub calculateError()
            error_(0) = vertex_(0).value_(0) + 2 * vertex_(1).value_(0)
            error_(1) = 3 * vertex_(1).value_(1)
        End Sub
        Public Function Jacobian(i As Integer) As Double(,)
            Return jacobian_(i)
        End Function
    End Class

    <Fact>
    Public Sub NumericJacobianOfAVertexPastTheFirstColumn()
        ' The second vertex's values stand at columns 1 and 2 of the whole problem.
        Dim v0 As New Global.plugin.BaseVertex_c(1), v1 As New Global.plugin.BaseVertex_c(2)
        v1.setIndexInJ(1)
        v1.value_(0) = 5 : v1.value_(1) = 7
        Dim e As New TwoVertexEdge
        e.addVertex(0, v0) : e.addVertex(1, v1)
        Assert.True(e.init())
        e.calculateError()
        e.calculateJacobian()
        Assert.Equal(1.0, e.Jacobian(0)(0, 0), 6) : Assert.Equal(0.0, e.Jacobian(0)(1, 0), 6)
        Assert.Equal(2.0, e.Jacobian(1)(0, 0), 6) : Assert.Equal(0.0, e.Jacobian(1)(0, 1), 6)
        Assert.Equal(0.0, e.Jacobian(1)(1, 0), 6) : Assert.Equal(3.0, e.Jacobian(1)(1, 1), 6)
        Assert.Equal(5.0, v1.value_(0)) : Assert.Equal(7.0, v1.value_(1))
    End Sub
End Class
