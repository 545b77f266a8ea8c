''' <summary>
''' The filter window (滤波器设计), the network, SVM and CART commands and the 2D mesh window (网格调试),
''' driven as a user does from the main window.
''' </summary>
Public Class FilterNetworkTests

    ''' <summary>Waits (at most 30 s) until the filter window's drawing thread has finished.</summary>
    Private Shared Sub WaitDrawn(f As Global.plugin.FormFIR)
        Dim busy = GetType(Global.plugin.FormFIR).GetField("vIsDraw_", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        Dim sw = Diagnostics.Stopwatch.StartNew
        Do
            Application.DoEvents()
            If Not CBool(busy.GetValue(f)) Then Exit Do
            Assert.True(sw.ElapsedMilliseconds < 30000, "the filter window kept drawing")
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    Private Shared Function Filtered(f As Global.plugin.FormFIR) As Double()
        WaitDrawn(f)
        Return f.DrawCurve1.Lines(1).y
    End Function

    ''' <summary>Runs a command until its answer holds the text (at most 30 s).</summary>
    Private Shared Sub WaitFor(line As String, text As String)
        Dim sw = Diagnostics.Stopwatch.StartNew
        While Not Cmd.Run(line).Contains(text)
            Assert.True(sw.ElapsedMilliseconds < 30000, line & " did not give " & text)
            Threading.Thread.Sleep(20)
        End While
    End Sub

    <Fact>
    Public Sub FirFiltersPassAndStopTheirBands()
        ' 1 + cos(pi i): a constant and the highest frequency, sampled at 1000 Hz.
        Cmd.Run("firx=ones(80,1)*[2,0]")
        Dim f = Cmd.Open(Of Global.plugin.FormFIR)(Cmd.Main().ToolStripButton_FIR)
        Try
            f.ComboBox_Var.SelectedItem = "firx"
            f.ComboBox_WindowType.SelectedIndex = 1                     ' Blackman
            f.NumericUpDown_SampleF.Value = 1000
            f.NumericUpDown_LimitF.Value = 250
            f.NumericUpDown_LimitLow.Value = 200
            f.NumericUpDown_LimitHigh.Value = 300
            f.NumericUpDown_FilterNum.Value = 60                        ' 61 taps, delay 30
            ' The pass band's gain is normalised to 1: the low-pass keeps the constant, the
            ' high-pass the alternation, the band-pass (200-300 Hz) neither, the band-stop both.
            Dim expected = {New Double() {1, 1}, New Double() {1, -1}, New Double() {0, 0}, New Double() {2, 0}}
            For t = 0 To 3
                f.ComboBox_FilterType.SelectedIndex = t
                ' a drawing still running from the changes above would drop the click's own one
                WaitDrawn(f)
                Using d As New Dialogs()
                    f.Button_windowFun.PerformClick()
                    Dim y = Filtered(f)
                    Assert.Equal(160, y.Length)
                    Assert.Equal(expected(t)(0), y(100), 2)
                    Assert.Equal(expected(t)(1), y(101), 2)
                    Assert.Contains("完成: 计算完成", d.Texts)
                End Using
            Next
            ' A window parameter that is no number is refused when the filter is designed.
            f.TextBox_window_a1.Text = "x"
            Using d As New Dialogs()
                f.Button_windowFun.PerformClick()
                Application.DoEvents()
                Assert.Contains("出错: 参数a1有误", d.Texts)
            End Using
        Finally
            WaitDrawn(f)
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub FirOrderComesBackAfterANormalizedFilter()
        Cmd.Run("firo=ones(40,1)*[2,0]")
        Dim f = Cmd.Open(Of Global.plugin.FormFIR)(Cmd.Main().ToolStripButton_FIR)
        Try
            f.ComboBox_Var.SelectedItem = "firo"
            f.NumericUpDown_FilterNum.Value = 20
            f.ComboBox_Method.SelectedIndex = 1                         ' IIR, order 1
            f.NumericUpDown_FilterNum.Value = 1
            f.ComboBox_Method.SelectedIndex = 0                         ' FIR again: 20
            WaitDrawn(f)
            f.ComboBox_Method.SelectedIndex = 7                         ' 均值滤波, then back to FIR
            f.ComboBox_Filter2.SelectedIndex = 0
            WaitDrawn(f)
            Assert.Equal(20D, f.NumericUpDown_FilterNum.Value)
        Finally
            WaitDrawn(f)
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub SmoothingFiltersOfATypedSignal()
        Cmd.Run("smx=[0;0;0;6;0;0;0;3;3;3]")
        Dim f = Cmd.Open(Of Global.plugin.FormFIR)(Cmd.Main().ToolStripButton_FIR)
        Try
            f.ComboBox_dispVar.SelectedItem = "smx"
            f.NumericUpDown_meanNum.Value = 3
            f.NumericUpDown_MedianNum.Value = 3
            f.TextBox_SGFilter_a.Text = "1"
            f.NumericUpDown_SGFilter_n.Value = 2
            f.NumericUpDown_SGFilter_m.Value = 2
            f.TextBox_Whittaker_r.Text = "10"
            f.TextBox_EKF_a.Text = "1" : f.TextBox_EKF_b.Text = "0" : f.TextBox_EKF_h.Text = "1"
            f.TextBox_EKF_q.Text = "0" : f.TextBox_EKF_r.Text = "1"
            f.NumericUpDown_NLMSFilter_WSize.Value = 3
            f.NumericUpDown_NLMSFilter_Iter.Value = 1
            f.TextBox_NLMS_mu.Text = "1"

            ' a drawing still running from the settings above would drop the next change's own one
            WaitDrawn(f)
            f.ComboBox_Method.SelectedIndex = 7                         ' 均值滤波: mean of 3
            Assert.Equal(2.0, Filtered(f)(3), 9) : Assert.Equal(3.0, Filtered(f)(8), 9)
            f.ComboBox_Method.SelectedIndex = 6                         ' 中值滤波: the spike goes
            Assert.Equal(0.0, Filtered(f)(3), 9) : Assert.Equal(3.0, Filtered(f)(8), 9)
            f.ComboBox_Method.SelectedIndex = 3                         ' SG: 5-point quadratic, 17/35 of the centre
            Assert.Equal(6.0 * 17 / 35, Filtered(f)(3), 9)
            f.ComboBox_Method.SelectedIndex = 15                        ' Whittaker keeps the sum, lowers the spike
            Assert.Equal(15.0, Filtered(f).Sum(), 9) : Assert.True(Filtered(f)(3) < 3)
            f.ComboBox_Method.SelectedIndex = 12                        ' Kalman, q = 0: running mean with the prior x0
            Assert.Equal(6.0 / 5, Filtered(f)(3), 9) : Assert.Equal(15.0 / 11, Filtered(f)(9), 9)
            f.ComboBox_Method.SelectedIndex = 2                         ' NLMS one-step predictor, one weight
            Assert.Equal(New Double() {0, 0, 0, 0, 0, 0, 0, 0, 0, 3}, Filtered(f).Select(Function(v) Math.Round(v, 9)))

            ' A convolution kernel that is no number is refused.
            Using d As New Dialogs()
                f.ComboBox_Method.SelectedIndex = 8
                WaitDrawn(f)
                f.RichTextBox_Conv.Text = "1,x"
                WaitDrawn(f)
                Assert.Contains(": 卷积系数有误", d.Texts)
            End Using
        Finally
            WaitDrawn(f)
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub NetworkTrainsOnTypedDataAndPredicts()
        Cmd.Run("nin=netcreatelayer("""",1)")
        Cmd.Run("nout=netcreateconnectlayer(nin,""copy"",1)")
        Cmd.Run("nw=netcreatework()")
        Assert.Contains("1.0000", Cmd.Run("networkinit(nw,nin,nout)"))
        Cmd.Run("nso=netcreatesolver(""adam"",0.2)")
        Cmd.Run("nop=netcreateoptimier()")
        Cmd.Run("netoptsetwork(nop,nw)")
        Cmd.Run("netoptsetsolver(nop,nso)")
        ' y = 2x + 1 learnt by one weight and one bias.
        Cmd.Run("nx=[0;1;2;3]")
        Cmd.Run("ny=[1;3;5;7]")
        Cmd.Run("netoptsettraindata(nop,nx,ny)")
        Cmd.Run("netoptsetitercount(nop,300)")
        Assert.Contains("1.0000", Cmd.Run("netoptsolve(nop)"))
        WaitFor("netoptisrun(nop)", "0.0000")
        Dim r = Cmd.Run("networkpredict(nw,[4;5])")
        Assert.Contains("8.99", r) : Assert.Contains("10.99", r)
        Assert.Contains("第2个参数与第1个参数维度不匹配", Cmd.Run("networkpredict(nw,[1,2])"))
    End Sub

    <Fact>
    Public Sub NetworkOfOneInputGivesEveryOutput()
        Cmd.Run("n1in=netcreatelayer("""",1)")
        Cmd.Run("n1out=netcreateconnectlayer(n1in,""copy"",3)")
        Cmd.Run("n1w=netcreatework()")
        Assert.Contains("1.0000", Cmd.Run("networkinit(n1w,n1in,n1out)"))
        Cmd.Run("n1p=networkpredict(n1w,2)")
        Assert.Equal(3, Cmd.Matrix("n1p").Length)
    End Sub

    <Fact>
    Public Sub NetworkTakesAPartOfItsInput()
        ' 8 nodes from position 3 of a 10-node input end on its last node.
        Cmd.Run("gpin=netcreatelayer("""",10)")
        Cmd.Run("gpl=netcreatelayer(""getpart"",8)")
        Cmd.Run("netlayersetinput1(gpl,gpin)")
        Cmd.Run("netlayersetpos(gpl,3)")
        Cmd.Run("gpw=netcreatework()")
        Assert.Contains("1.0000", Cmd.Run("networkinit(gpw,gpin,gpl)"))
    End Sub

    <Fact>
    Public Sub SvmSeparatesTwoClasses()
        Cmd.Run("svx=[0,0;1,0;0,1;3,3;4,3;3,4]")
        Cmd.Run("svy=[-1;-1;-1;1;1;1]")
        Cmd.Run("svo=svmcreate(""line"")")
        Assert.Contains("SVM尚未训练", Cmd.Run("svmpredict(svo,[1,1])"))
        Cmd.Run("svmsetdata(svo,svy,svx)")
        Assert.Contains("1.0000", Cmd.Run("svmsolve(svo)"))
        ' The widest margin lies on x + y = 3.5 between (1,0), (0,1) and (3,3): w = (0.4, 0.4),
        ' b = -1.4, so f(0.5,0.5) = -1 and f(3.5,3.5) = 1.4.
        Dim w = Cmd.Run("svmgetparam(svo)")
        Assert.Contains("0.400", w) : Assert.Contains("0.399", w)
        Dim f = Cmd.Run("svmpredict(svo,[0.5,0.5;3.5,3.5])")
        Assert.Contains("-1.0000", f) : Assert.Contains("1.4000", f)
        ' A Gaussian kernel also separates them.
        Cmd.Run("svg=svmcreate(""gauss"")")
        Cmd.Run("svmsetdata(svg,svy,svx)")
        Assert.Contains("1.0000", Cmd.Run("svmsolve(svg)"))
        Dim c = Cmd.Run("svmpredict(svg,[0.2,0.3;3.6,3.2],1)")
        Assert.Matches("-1\.0+\s+1\.0+", c)
    End Sub

    <Fact>
    Public Sub CartClassifiesASmallSet()
        Cmd.Run("ctx=[0,0;1,0;0,1;3,3;4,3;3,4]")
        Cmd.Run("cty=[0;0;0;1;1;1]")
        Cmd.Run("ctt=cartcreate()")
        Cmd.Run("cartsetdata(ctt,ctx,cty,[0,0],1)")
        Assert.Contains("2.0000", Cmd.Run("cartgetinputsize(ctt)"))
        Assert.Contains("1.0000", Cmd.Run("carttrain(ctt)"))
        WaitFor("cartistrain(ctt)", "0.0000")
        ' The first feature splits the set at x <= 1.
        Dim r = Cmd.Run("cartpredict(ctt,[0.5,0.5;3.5,3.5;4,0])")
        Assert.Matches("0\.0+\s+1\.0+\s+1\.0+", r)
        Assert.Contains("第1个参数不是CART对象", Cmd.Run("cartpredict(ctx,[1,2])"))
    End Sub

    ''' <summary>Answers a file dialog with the path, as a user types it and presses Open.</summary>
    Private Shared Function OpenPath(path As String) As Func(Of Form, Boolean)
        Return Function(dlg As Form)
                   Dim all As New List(Of Control)
                   Dim walk As Action(Of Control) = Sub(c)
                                                        all.Add(c)
                                                        For Each s As Control In c.Controls : walk(s) : Next
                                                    End Sub
                   walk(dlg)
                   Dim name = all.OfType(Of ComboBox).FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                   If name Is Nothing Then Return False
                   name.Text = path
                   all.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Open").PerformClick()
                   Return True
               End Function
    End Function

    <Fact>
    Public Sub Mesh2DLoadsAMeshAndFindsTheNearestNode()
        Dim nodes = IO.Path.Combine(IO.Path.GetTempPath(), "mesh2d_nodes.txt")
        Dim elems = IO.Path.Combine(IO.Path.GetTempPath(), "mesh2d_elements.txt")
        IO.File.WriteAllText(nodes, "node" & vbLf & "4" & vbLf & "1, 0, 0" & vbLf & "2, 10, 0" & vbLf & "3, 10, 10" & vbLf & "4, 0, 10" & vbLf)
        IO.File.WriteAllText(elems, "element" & vbLf & "2" & vbLf & "1, 1, 2, 3" & vbLf & "2, 1, 3, 4" & vbLf)
        Dim f = Cmd.Open(Of Global.plugin.FormMesh2D)(Cmd.Main().ToolStripMenuItem11)
        Try
            Using d As New Dialogs()
                f.导入三角形单元ToolStripMenuItem.PerformClick()
                Assert.Contains("出错: 请先导入节点", d.Texts)
            End Using
            Using d As New Dialogs(OpenPath(nodes))
                f.导入节点ToolStripMenuItem1.PerformClick()
                Assert.Contains("成功: 导入节点成功", d.Texts)
            End Using
            Using d As New Dialogs(OpenPath(elems))
                f.导入三角形单元ToolStripMenuItem.PerformClick()
                Assert.Contains("成功: 导入单元成功", d.Texts)
            End Using
            Assert.NotNull(f.PictureBox_image.Image)
            ' The title shows the mesh point under the cursor; two points give the picture's scale.
            Dim move = GetType(Control).GetMethod("OnMouseMove", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            Dim at = Function(x As Integer, y As Integer) As Double()
                         move.Invoke(f.PictureBox_image, {New MouseEventArgs(MouseButtons.None, 0, x, y, 0)})
                         Return f.Text.Split(","c).Select(Function(s) Double.Parse(s)).ToArray()
                     End Function
            Dim p0 = at(0, 0), p1 = at(100, 100)
            Dim kx = (p1(0) - p0(0)) / 100, ky = (p1(1) - p0(1)) / 100
            ' A point a tenth of a unit from node 3 (10, 10).
            at(CInt((9.9 - p0(0)) / kx), CInt((10 - p0(1)) / ky))
            Using d As New Dialogs()
                f.获取当前节点IDToolStripMenuItem.PerformClick()
                Assert.Single(d.Texts)
                Assert.StartsWith(": 最近ID为3, 距离:", d.Texts(0))
                Assert.Equal(0.1, Double.Parse(d.Texts(0).Split(":"c).Last()), 1)
            End Using
            ' A display range that is one point on both axes is refused.
            Using d As New Dialogs(Function(dlg As Form)
                                       Dim box = dlg.Controls.OfType(Of TextBox).FirstOrDefault
                                       If box Is Nothing Then Return False
                                       box.Text = "5, 5, 5, 5"
                                       dlg.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "OK").PerformClick()
                                       Return True
                                   End Function)
                f.显示范围ToolStripMenuItem.PerformClick()
                Assert.Contains("出错: 参数有误", d.Texts)
            End Using
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub SavitzkyGolayTakesOrderAndHalfWidthAsShown()
        Cmd.Run("sgt=[0;1;0;2;0;3;1;4;2;5;3;6;2;5;1;4;0;3;0;2]")
        Dim f = Cmd.Open(Of Global.plugin.FormFIR)(Cmd.Main().ToolStripButton_FIR)
        Try
            f.ComboBox_dispVar.SelectedItem = "sgt"
            WaitDrawn(f)
            ' cubic fits over 13 and 15 points (half-widths 6 and 7), the ends mirrored
            f.ComboBox_Method.SelectedIndex = 3
            Assert.Equal(3.55944056, Filtered(f)(9), 7)
            f.NumericUpDown_SGFilter_m.Value = 7
            Assert.Equal(3.74751131, Filtered(f)(9), 7)
            Assert.Equal(0.37466063, Filtered(f)(0), 7)
        Finally
            WaitDrawn(f)
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub DolphChebyshevWindowDesignsItsTaps()
        ' An impulse gives the 61 taps: sinc(k/2)/2 times chebwin(61, at), scaled to a DC gain of 1.
        Cmd.Run("fimp=[1;zeros(69,1)]")
        Dim f = Cmd.Open(Of Global.plugin.FormFIR)(Cmd.Main().ToolStripButton_FIR)
        Try
            f.ComboBox_Var.SelectedItem = "fimp"
            f.NumericUpDown_SampleF.Value = 1000
            f.NumericUpDown_LimitF.Value = 250
            f.NumericUpDown_FilterNum.Value = 60
            f.ComboBox_FilterType.SelectedIndex = 0
            f.ComboBox_WindowType.SelectedIndex = 6
            Assert.Equal("100", f.TextBox_window_a1.Text)
            For Each c In {New Double() {100, 0.0000101837, -0.1006177343}, New Double() {60, 0.0002436779, -0.1028823757}}
                f.TextBox_window_a1.Text = c(0).ToString
                WaitDrawn(f)
                Using d As New Dialogs()
                    f.Button_windowFun.PerformClick()
                    Dim y = Filtered(f)
                    Assert.Equal(c(1), y(1), 9) : Assert.Equal(c(2), y(27), 9)
                End Using
            Next
        Finally
            WaitDrawn(f)
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub NetworkFunctionsOfOneVariable()
        ' x tanh(e^x); the line clipped at 1; the antisymmetric part (X - X')/2 of a square matrix
        Dim r = Cmd.Run("netfunbyxtanhexp([-1,0.5])")
        Assert.Contains("-0.3521354905", r) : Assert.Contains("0.4643409705", r)
        r = Cmd.Run("netfunbylline([-2,0.3,4])")
        Assert.Contains("-1.00000000", r) : Assert.Contains("0.3000000", r) : Assert.DoesNotContain("4.00", r)
        Assert.Contains("-0.50000000", Cmd.Run("netfunbyantisym([1,2;3,4])"))
        Assert.Contains("仅接收1个参数", Cmd.Run("netfunbylline([1,2],3)"))
    End Sub

    <Fact>
    Public Sub PeakFitKeepsTheResultOfEachSplit()
        ' One peak 3·exp(-(x-10)²/4) on a baseline of 0.5, fitted as one Lorentzian and as one Gaussian peak.
        Dim p As New Global.plugin.ClassFitPeak_c
        ReDim p.data(20, 1)
        For x = 0 To 20
            p.data(x, 0) = x : p.data(x, 1) = 3 * Math.Exp(-(x - 10) ^ 2 / 4) + 0.5
        Next
        p.minVarNum = 4 : p.maxVarNum = 4
        ' The fit runs as the program runs it, with its main window open.
        Cmd.Main()
        p.Run()
        Dim fits = CType(GetType(Global.plugin.ClassFitPeak_c).GetField("var_", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(p), List(Of Global.plugin.FitPeak_s))
        Assert.Equal(2, fits.Count)
        Assert.Null(fits(0).varGauss) : Assert.Equal(1, fits(0).varLorentz.GetLength(0))
        Assert.True(fits(1).er < 0.000001, fits(1).er.ToString)
        Assert.Equal(3.0, fits(1).varGauss(0, 0), 3) : Assert.Equal(10.0, fits(1).varGauss(0, 1), 3)
        Assert.Equal(0.5, fits(1).y0, 3)
    End Sub
End Class
