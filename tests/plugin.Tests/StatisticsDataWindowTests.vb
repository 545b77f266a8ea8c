''' <summary>
''' The statistics, plotting, data, stock and loan windows, opened from the main window's menus,
''' toolbar and commands, filled with typed data and run by their buttons.
''' </summary>
Public Class StatisticsDataWindowTests
    <Fact>
    Public Sub LoanScheduleRepaysAnnuity()
        Dim f = Cmd.Open(Of Global.plugin.FormMoney)(Cmd.Main().贷款计算)
        Try
            ' 12000 at 6% a year over 12 months: the annuity is P*r*q^n/(q^n-1) with r = 0.005,
            ' 1032.797 a month, 12393.57 in all; the first month's interest is 12000*0.005 = 60.
            f.ComboBox_Type.SelectedIndex = 0
            f.ComboBox_daiMoney.Text = "12,000"
            f.ComboBox_time.SelectedIndex = 1
            f.ComboBox_year.Text = "12"
            f.ComboBox_ratio.Text = "6"
            f.Button_run.PerformClick()
            Assert.Equal(12, f.ListView1.Items.Count)
            Assert.Equal("1032.8", f.ListView1.Items(0).SubItems(2).Text)
            Assert.Equal("60", f.ListView1.Items(0).SubItems(3).Text)
            Assert.Equal("972.8", f.ListView1.Items(0).SubItems(4).Text)
            Assert.Equal("12393.57", f.TextBox_huanMoney.Text)
            Assert.Equal("393.57", f.TextBox_HunaLixi.Text)
            ' Equal principal: 1000 + 60 in the first month, interest 12000*0.005*13/2 = 390.
            f.ComboBox_Type.SelectedIndex = 1
            f.ComboBox_time.SelectedIndex = 1
            f.Button_run.PerformClick()
            Assert.Equal("1060", f.ListView1.Items(0).SubItems(2).Text)
            Assert.Equal("390", f.TextBox_HunaLixi.Text)
            ' A term of 1.5 months is refused.
            f.ComboBox_year.Text = "1.5"
            Using d As New Dialogs()
                f.Button_run.PerformClick()
                Application.DoEvents()
                Assert.Contains(d.Texts, Function(t) t.Contains("贷款时间必须为整数"))
            End Using
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub DistributionFunctionsAndFittingOfTypedData()
        ' Standard normal: density at 1 is exp(-1/2)/sqrt(2*pi) = 0.2419707; the CDF at 1.96 is
        ' 0.9750021 and its inverse at 0.975 is 1.9599640.
        Dim out = Cmd.Run("datapdfbynormal(1,0,1)")
        Assert.Contains("0.24197", out)
        out = Cmd.Run("datacdfbynormal(1.96,0,1)")
        Assert.Contains("0.97500", out)
        out = Cmd.Run("datainvcdfbynormal(0.975,0,1)")
        Assert.Contains("1.95996", out)
        Assert.Contains("函数参数个数有误", Cmd.Run("datacdfbynormal(1.96,0)"))
        Cmd.Run("sample=[1,2,3,4,5,6,7,8,9,10,11,12,13,14,15,16,17,18,19,20]")
        ' Jarque-Bera of 1..20: skewness 0, kurtosis 1983.3375/33.25^2 = 1.79398, so
        ' JB = 20/6 * (1.79398 - 3)^2 / 4 = 1.21206 and its p-value exp(-JB/2) = 0.54551.
        Assert.Contains("0.54551", Cmd.Run("datanormaltestbyjb(sample)"))

        Dim f = Cmd.Open(Of Global.plugin.FormPDFFun)(Cmd.Main().ToolStripMenuItem15)
        Try
            f.TabControl1.SelectedTab = f.TabPage2
            Using d As New Dialogs()
                f.Button_Solve.PerformClick()
                Application.DoEvents()
                Assert.Contains(d.Texts, Function(t) t.Contains("没有设置【数据样本】"))
            End Using
            ' The sample 1..20 has the empirical CDF (i-0.5)/20 at x = i, exactly the uniform
            ' distribution on [0.5, 20.5]: it fits with no error and ranks first.
            f.ComboBox_data.Text = "sample"
            f.NumericUpDown_IterNum.Value = 500
            f.Button_Solve.PerformClick()
            Dim sw = Stopwatch.StartNew()
            Do
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            Loop Until (f.ListView_res.Items.Count > 0 AndAlso Not f.ProgressBar_Process.Visible) OrElse sw.ElapsedMilliseconds > 30000
            Assert.False(f.ProgressBar_Process.Visible)
            Assert.Equal("Uniform", f.ListView_res.Items(0).SubItems(1).Text)
            Assert.True(Double.Parse(f.ListView_res.Items(0).SubItems(2).Text) < 0.000001)
            ' 查看 shows the best fit's curves over the sample.
            f.ListView_res.Items(0).Selected = True
            f.查看ToolStripMenuItem.PerformClick()
            Assert.StartsWith("Uniform", f.DrawCurve_.Title)
        Finally
            ' Closing while the fit still runs would wait on it; a run past the limit is stopped
            ' and its window left open instead.
            If f.ProgressBar_Process.Visible Then f.Button_Stop.PerformClick() Else f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ProbabilityFitWindowClosesDuringARun()
        ' Closing stops the fit and waits for it while its threads still refresh the window.
        Cmd.Run("sample=[1,2,3,4,5,6,7,8,9,10,11,12,13,14,15,16,17,18,19,20]")
        Dim f = Cmd.Open(Of Global.plugin.FormPDFFun)(Cmd.Main().ToolStripMenuItem15)
        f.TabControl1.SelectedTab = f.TabPage2
        f.ComboBox_data.Text = "sample"
        f.NumericUpDown_nbirdNum.Value = 1000
        f.NumericUpDown_IterNum.Value = 1000000
        f.Button_Solve.PerformClick()
        Dim sw = Stopwatch.StartNew()
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop Until f.ListView_res.Items.Count > 0 OrElse sw.ElapsedMilliseconds > 30000
        Assert.True(f.ProgressBar_Process.Visible)
        f.Close()
        Assert.True(f.IsDisposed)
    End Sub

    <Fact>
    Public Sub KernelDensityOfTypedData()
        Cmd.Run("kd=[1,2,3,5,8]")
        Dim f = Cmd.Open(Of Global.plugin.FormKDE)(Cmd.Main().ToolStripMenuItem17)
        Try
            ' Gaussian kernels of width 1 on 1,2,3,5,8: f(x) = sum(phi(x - xi)) / 5.
            f.ComboBox_Data.Text = "kd"
            f.ComboBox_fun.SelectedIndex = 0
            f.CheckBox_same.Checked = True
            f.TextBox_w.Text = "1"
            f.Button_OK.PerformClick()
            Dim est = f.DrawCurve_.Lines(1)
            Dim pts() As Double = {1, 2, 3, 5, 8}
            For i As Integer = 0 To est.x.Length - 1 Step 40
                Dim x = est.x(i)
                Dim expected = pts.Sum(Function(p) Math.Exp(-(x - p) ^ 2 / 2) / Math.Sqrt(2 * Math.PI)) / 5
                Assert.Equal(expected, est.y(i), 9)
            Next
            ' The ratio 7 of the data range 8 - 1 gives the same width 1.
            Dim same = est.y.ToArray
            f.CheckBox_same.Checked = False
            f.TextBox_r.Text = "7"
            f.Button_OK.PerformClick()
            Assert.Equal(same, f.DrawCurve_.Lines(1).y)
            Using d As New Dialogs()
                f.CheckBox_same.Checked = True
                f.TextBox_w.Text = "0"
                f.Button_OK.PerformClick()
                Application.DoEvents()
                Assert.Contains(d.Texts, Function(t) t.Contains("[窗宽]参数必须大于0"))
            End Using
        Finally
            f.Close()
        End Try
        ' From the command line: kernels on the same points, their CDF values given, width 1; the
        ' density at 3 is (phi(2) + phi(1) + phi(0) + phi(2) + phi(5)) / 5 = 0.1497793.
        Cmd.Run("kc=[0.1,0.3,0.5,0.7,0.9]")
        Cmd.Run("k=kdeinitbyauto(kd,kc)")
        Assert.Contains("5", Cmd.Run("kdegetparamsize(k)"))
        Cmd.Run("kdesetwidth(k,1)")
        Assert.Contains("0.149779", Cmd.Run("kdecalcpdf(k,3)"))
    End Sub

    <Fact>
    Public Sub StockWatchReadsLocallyServedQuotes()
        ' The quotes come from a server this test starts on 127.0.0.1, which the StockServer
        ' setting points the window at; two records in the list format the code parses.
        Dim body = "jQuery1({""rc"":0,""data"":{""total"":2,""diff"":[" &
            "{""f2"":12.5,""f3"":1.2,""f5"":1000,""f6"":12500,""f8"":0.5,""f9"":10.2,""f12"":""600001"",""f14"":""测试甲"",""f15"":12.8,""f16"":12.1,""f17"":12.3,""f20"":1000000000,""f21"":800000000}," &
            "{""f2"":8.1,""f3"":-0.4,""f5"":300,""f6"":2430,""f8"":0.2,""f9"":7.5,""f12"":""000002"",""f14"":""测试乙"",""f15"":8.3,""f16"":8.0,""f17"":8.2,""f20"":500000000,""f21"":400000000}]}});"
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        Dim server As New Net.HttpListener()
        server.Prefixes.Add("http://127.0.0.1:" & port & "/")
        server.Start()
        Dim serve As AsyncCallback = Nothing
        serve = Sub(ar)
                    Try
                        Dim c = server.EndGetContext(ar)
                        server.BeginGetContext(serve, Nothing)
                        Threading.Thread.Sleep(200)
                        Dim b = Text.Encoding.UTF8.GetBytes(body)
                        c.Response.OutputStream.Write(b, 0, b.Length)
                        c.Response.Close()
                    Catch ex As Exception
                    End Try
                End Sub
        server.BeginGetContext(serve, Nothing)
        Global.plugin.My.Settings.StockServer = "http://127.0.0.1:" & port
        Dim f = Cmd.Open(Of Global.plugin.FormStock)(Cmd.Main().ToolStripMenuItem16)
        Try
            f.TabControl_Stock.SelectedTab = f.TabPage2
            f.Button_updateStart.PerformClick()
            ' A second start while the first fetch runs is refused.
            Using d As New Dialogs()
                f.Button_updateStart.PerformClick()
                Application.DoEvents()
                Assert.Contains(d.Texts, Function(t) t.Contains("当前有线程开启"))
            End Using
            Dim sw = Stopwatch.StartNew()
            Do While f.IsRun() AndAlso sw.ElapsedMilliseconds < 30000
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            Loop
            Assert.False(f.IsRun())
            f.TabControl_Stock.SelectedTab = f.TabPage1
            f.TextBox_Search.Text = "600001"
            Assert.Equal(1, f.ListView_Stock.Items.Count)
            Assert.Equal("测试甲", f.ListView_Stock.Items(0).SubItems(1).Text)
            f.TextBox_Search.Text = "测试乙"
            Assert.Equal("000002", f.ListView_Stock.Items(0).SubItems(2).Text)
            f.TextBox_Search.Text = "测试"
            Assert.Equal(2, f.ListView_Stock.Items.Count)
            ' Stored under today's date in the parameter order: high, low, open, close, change.
            Dim st As New Global.plugin.ClassStock(Global.plugin.ModuleFun4.StockType_E.ShangHai_E, 600001)
            Assert.Equal({12.8}, st.GetParams(Now, Now, Global.plugin.ModuleFun4.StockParamType_E.MaxPrice_E))
            Assert.Equal({12.5}, st.GetParams(Now, Now, Global.plugin.ModuleFun4.StockParamType_E.ClosePrice_E))
            Assert.Equal({1.2}, st.GetParams(Now, Now, Global.plugin.ModuleFun4.StockParamType_E.PctCHG_E))
        Finally
            f.Close()
            Global.plugin.My.Settings.StockServer = ""
            server.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TableConvertsToTriples()
        ' Column values 1,2,3 in the first row, rows 10 and 20 in the first column. The dialog is
        ' modal, so it is filled and confirmed from the answer callback; a bad cell is refused
        ' first, then mended.
        Dim busy = False
        Dim answer = Function(w As Form) As Boolean
                         Dim t = TryCast(w, Global.plugin.FormDataTable)
                         If t Is Nothing Then Return False
                         If busy Then Return True
                         busy = True
                         Dim g = t.DataGridView_
                         Dim cells(,) As String = {{"", "1", "2", "3"}, {"10", "5", "6", "7"}, {"20", "8", "x", "1e1"}}
                         For r = 0 To 2
                             For c = 0 To 3
                                 g.Rows(r).Cells(c).Value = cells(r, c)
                             Next
                         Next
                         ' the refusal's message box is closed by the same answerer
                         t.Button_OK.PerformClick()
                         g.Rows(2).Cells(2).Value = "9"
                         t.Button_OK.PerformClick()
                         Return True
                     End Function
        Using d As New Dialogs(answer)
            Cmd.Run("datafrom3dtable()")
            Assert.Contains(d.Texts, Function(s) s.Contains("第3行3列无法提取有效数值"))
            Dim ans = Cmd.Main().Math1(0).K1
            Dim expected(,) As Double = {{10, 1, 5}, {10, 2, 6}, {10, 3, 7}, {20, 1, 8}, {20, 2, 9}, {20, 3, 10}}
            Assert.Equal(expected, ans)
        End Using
    End Sub

    <Fact>
    Public Sub DataPointsExtractedFromImage()
        ' A 120x100 white image with a black line from (10,70) to (110,30), dropped on the window.
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "plotdata_line.png")
        Using bmp As New Bitmap(120, 100)
            Using g = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                g.DrawLine(New Pen(Color.Black, 2), 10, 70, 110, 30)
            End Using
            bmp.Save(path)
        End Using
        Dim f = Cmd.Open(Of Global.plugin.FormPlotData)(Cmd.Main().ToolStripButton_提取数据)
        Try
            Dim drop = GetType(Control).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            drop.Invoke(f, {New DragEventArgs(New DataObject(DataFormats.FileDrop, {path}), 0, 0, 0, DragDropEffects.All, DragDropEffects.None)})
            Assert.Equal(120, f.PictureBox_obj.Image.Width)
            ' The curve's colour, as the eyedropper sets it; 获取 traces it column by column.
            f.Label_Color.BackColor = Color.Black
            Using d As New Dialogs()
                f.获取ToolStripMenuItem.PerformClick()
                Application.DoEvents()
                Assert.Contains(d.Texts, Function(t) t.Contains("数据已经在左边的列表框里"))
            End Using
            ' Every point found lies on y = 70 - 0.4 (x - 10), within the pen's width, from one
            ' end of the line to the other.
            Dim pts = f.ListView_data.Items.Cast(Of ListViewItem).Select(Function(it) New Point(CInt(it.SubItems(1).Text), CInt(it.SubItems(2).Text))).ToList
            Assert.True(pts.Count >= 3)
            For Each p In pts
                Assert.InRange(p.Y - (70 - 0.4 * (p.X - 10)), -1.5, 1.5)
            Next
            Assert.InRange(pts.First.X, 9, 12)
            Assert.InRange(pts.Last.X, 106, 111)
            ' A colour the image does not hold is not found.
            f.Label_Color.BackColor = Color.Red
            Using d As New Dialogs()
                f.获取ToolStripMenuItem.PerformClick()
                Application.DoEvents()
                Assert.Contains(d.Texts, Function(t) t.Contains("请确认你拾取了曲线的颜色值"))
            End Using
            ' 导入数据 reads a text file with Windows line ends and ";" at the line ends; the points
            ' are appended to the list.
            IO.File.WriteAllText(path & ".txt", "x = [1,2,3];" & vbCrLf & "y = [4,5,6];" & vbCrLf)
            Dim bf = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
            Dim pick = Function(w As Form) As Boolean
                           Dim fd = w.GetType.GetField("owner", bf)
                           If fd Is Nothing OrElse Not TypeOf fd.GetValue(w) Is FileDialog Then Return False
                           CType(GetType(FileDialog).GetField("fileNameComboBox", bf).GetValue(fd.GetValue(w)), ComboBox).Text = path & ".txt"
                           CType(GetType(FileDialog).GetField("openSaveButton", bf).GetValue(fd.GetValue(w)), Button).PerformClick()
                           Return True
                       End Function
            Dim n = f.ListView_data.Items.Count
            Using d As New Dialogs(pick)
                f.导入数据ToolStripMenuItem.PerformClick()
            End Using
            Assert.Equal({"1,4", "2,5", "3,6"}, f.ListView_data.Items.Cast(Of ListViewItem).Skip(n).Select(Function(it) it.SubItems(1).Text & "," & it.SubItems(2).Text))
            ' After 获取, the origin-based export writes each y up from the image's bottom edge.
            IO.File.Delete(path & ".txt")
            Using d As New Dialogs(pick)
                f.ToolStripMenuItem15.PerformClick()
            End Using
            Assert.Contains("y = [ " & String.Join(",", f.ListView_data.Items.Cast(Of ListViewItem).Select(Function(it) 100 - CInt(it.SubItems(2).Text))) & " ];", IO.File.ReadAllText(path & ".txt"))
        Finally
            f.Close()
            IO.File.Delete(path)
            IO.File.Delete(path & ".txt")
        End Try
    End Sub

    <Fact>
    Public Sub DataPointsOfARedCurveAcrossHueZero()
        ' The curve is drawn in RGB 255,0,4 (hue 359.1 degrees) and the picked colour is 255,4,0
        ' (hue 0.9): 1.9 degrees apart around the colour circle, so the curve is found.
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "plotdata_red.png")
        Using bmp As New Bitmap(120, 100)
            Using g = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                g.DrawLine(New Pen(Color.FromArgb(255, 0, 4), 2), 10, 50, 110, 50)
            End Using
            bmp.Save(path)
        End Using
        Dim f = Cmd.Open(Of Global.plugin.FormPlotData)(Cmd.Main().ToolStripButton_提取数据)
        Try
            Dim drop = GetType(Control).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            drop.Invoke(f, {New DragEventArgs(New DataObject(DataFormats.FileDrop, {path}), 0, 0, 0, DragDropEffects.All, DragDropEffects.None)})
            f.Label_Color.BackColor = Color.FromArgb(255, 4, 0)
            Using d As New Dialogs()
                f.获取ToolStripMenuItem.PerformClick()
                Application.DoEvents()
                Assert.Contains(d.Texts, Function(t) t.Contains("数据已经在左边的列表框里"))
            End Using
            Assert.All(f.ListView_data.Items.Cast(Of ListViewItem), Sub(it) Assert.InRange(CInt(it.SubItems(2).Text), 49, 51))
        Finally
            f.Close()
            IO.File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub PlotDrawsDataInTheTwoDimensionalWindows()
        Cmd.Run("px=[0,1,2,3]")
        Cmd.Run("py=[0,1,4,9]")
        Assert.Contains("Plot函数接受2n个参数", Cmd.Run("plot(px)"))
        Dim before = Application.OpenForms.OfType(Of Global.plugin.二维绘图).Count
        Cmd.Run("plot(px,py)")
        Dim p = Application.OpenForms.OfType(Of Global.plugin.二维绘图).Last
        Try
            Assert.Equal(before + 1, Application.OpenForms.OfType(Of Global.plugin.二维绘图).Count)
            ' One curve named after its y, through the typed points.
            Dim line = p.DrawCurve1.Lines(0)
            Assert.Equal("py", line.Name)
            Assert.Equal({0.0, 1, 2, 3}, line.x)
            Assert.Equal({0.0, 1, 4, 9}, line.y)
        Finally
            p.Close()
        End Try
        ' Bars of the same y values, drawn in Form_PlotBar.
        Cmd.Run("plotbar(py)")
        Dim b = Application.OpenForms.OfType(Of Global.plugin.Form_PlotBar).Last
        Try
            Assert.Equal({0.0, 1, 4, 9}, b.BarUp_Y)
            Assert.NotNull(b.PictureBox_obj.Image)
        Finally
            b.Close()
        End Try
        ' Bars at x values 0.01 apart with no widths given are 0.8 of that spacing wide.
        Cmd.Run("plotbar(py,"""","""","""","""","""",[0.01,0.02,0.03,0.04])")
        b = Application.OpenForms.OfType(Of Global.plugin.Form_PlotBar).Last
        Try
            Assert.All(b.BarY_X_Witdh, Sub(w) Assert.Equal(0.008, w, 12))
        Finally
            b.Close()
        End Try
    End Sub

    <Fact>
    Public Sub CurveMatchCopiesTheSelectionOfASharedXCurve()
        ' ploty gives both curves the x of its first argument; matching 曲线2 to 曲线1 over the
        ' selection x 1..3 copies the three y values there.
        Cmd.Run("mx=[0,1,2,3,4]")
        Cmd.Run("ma=[1,2,3,4,5]")
        Cmd.Run("mb=[0,0,0,0,0]")
        Cmd.Run("ploty(mx,ma,mb)")
        Dim p = Application.OpenForms.OfType(Of Global.plugin.二维绘图).Last
        Try
            Dim d = p.DrawCurve1
            Dim menu = CType(GetType(TalteVio.DrawCurve).GetProperty("曲线ToolStripMenuItem", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(d), ToolStripMenuItem)
            Dim area = menu.DropDownItems.OfType(Of ToolStripMenuItem).First(Function(i) i.Text = "曲线2").DropDownItems.OfType(Of ToolStripMenuItem).First(Function(i) i.Text = "选区")
            d.SelectArea = {Nothing, New TalteVio.ClassSelect With {.A = 3, .B = 1}}
            area.DropDownItems.OfType(Of ToolStripMenuItem).First(Function(i) i.Text = "匹配").DropDownItems.OfType(Of ToolStripMenuItem).First(Function(i) i.Text = "曲线1").PerformClick()
            Assert.Equal({0.0, 2, 3, 4, 0}, d.Lines(2).y)
        Finally
            p.Close()
        End Try
    End Sub

    <Fact>
    Public Sub SpecimenViewShowsCylinderAndPoints()
        Cmd.Run("cy=[0,0,0,1,2]")
        Cmd.Run("pts=[0,0,0;0.5,0,1;0,0.5,2]")
        Assert.Contains("第1个参数的第4个元素必须大于0", Cmd.Run("plotcylindpoints([0,0,0,0,2],pts)"))
        Cmd.Run("plotcylindpoints(cy,pts)")
        Dim f = Application.OpenForms.OfType(Of Global.plugin.FormSpecimen3D).Last
        Try
            ' One check box per point cloud; the view starts at the angles 165 and 30 degrees and
            ' is rendered off the UI thread into the picture box.
            Assert.Contains(f.Panel1.Controls.OfType(Of CheckBox), Function(c) c.Text = "显示第1点云")
            Assert.Equal(165D, f.NumericUpDown_Angle1.Value)
            Assert.Equal(30D, f.NumericUpDown_Angle2.Value)
            Dim sw = Stopwatch.StartNew()
            Do While f.PictureBox1.Image Is Nothing AndAlso sw.ElapsedMilliseconds < 30000
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            Loop
            Dim img = CType(f.PictureBox1.Image, Bitmap)
            Assert.NotNull(img)
            Assert.Equal(f.PictureBox1.Width, img.Width)
            ' The cylinder's side is filled in the colour its button shows.
            Dim fill = f.Button_FillColor.BackColor.ToArgb
            Dim filled = 0
            For x = 0 To img.Width - 1 Step 4
                For y = 0 To img.Height - 1 Step 4
                    If img.GetPixel(x, y).ToArgb = fill Then filled += 1
                Next
            Next
            Assert.True(filled > 20)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub SpecimenViewClosedWhileRenderingStaysUp()
        ' A render that finishes after the view is closed hands its image to no one and ends
        ' quietly; on the render thread a throw would end the program.
        Cmd.Run("plotcylindpoints([0,0,0,1,2],[0,0,0;0.5,0,1;0,0.5,2])")
        Dim f = Application.OpenForms.OfType(Of Global.plugin.FormSpecimen3D).Last
        Dim sw = Stopwatch.StartNew()
        Do While f.PictureBox1.Image Is Nothing AndAlso sw.ElapsedMilliseconds < 30000
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        f.Close()
        Dim render = GetType(Global.plugin.FormSpecimen3D).GetMethod("DrawThread", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        Dim t = Threading.Tasks.Task.Run(Sub() render.Invoke(f, Nothing))
        Assert.True(t.Wait(30000))
    End Sub

    <Fact>
    Public Sub DetrendRemovesTheLeastSquaresPolynomial()
        ' A line leaves zeros; order 1 of 2,7,1,8,2,8 leaves the residuals of its fitted line
        ' (the first -23/21), order 0 the deviations from the mean 14/3.
        Cmd.Run("dz=datadetrend([1,3,5,7,9])")
        Assert.All(Cmd.Matrix("dz").Cast(Of Double), Sub(v) Assert.Equal(0.0, v, 12))
        Assert.Contains("-1.0952380952", Cmd.Run("datadetrend([2,7,1,8,2,8])"))
        Assert.Contains("-2.6666666666", Cmd.Run("datadetrend([2,7,1,8,2,8],0)"))
        Assert.Contains("第2个参数有误", Cmd.Run("datadetrend([1,2,3],-1)"))
    End Sub

    <Fact>
    Public Sub DataIntegralTakesTheSamplingRateAndTheCount()
        ' Sampled at 2 per unit, integrated twice by the trapezoid rule from 0: 0, 1/16, 1/2, 33/16, 6.
        Dim r = Cmd.Run("dataintegral([0,1,4,9,16],2,2)")
        Assert.Contains("0.0625000000", r) : Assert.Contains("2.0625000000", r) : Assert.Contains("6.0000000000", r)
        Assert.Contains("0.7500000000", Cmd.Run("dataintegral([1,1,1,1,1],4)"))
        Assert.Contains("第2个参数有误", Cmd.Run("dataintegral([1,2],1)"))
    End Sub

    <Fact>
    Public Sub KernelDensityMadeByItsType()
        ' Gaussian kernels of width 0.5 on 0, 1 and 3: f(0.5) = (phi(1) + phi(1) + phi(5)) / 1.5.
        Cmd.Run("kt=kdeinitbytype(3)")
        Assert.Contains("3.000", Cmd.Run("kdegetparamsize(kt)"))
        Cmd.Run("kdesetparam(kt,[0,1,3])")
        Cmd.Run("kdesetwidth(kt,0.5)")
        Assert.Contains("0.3226286238", Cmd.Run("kdecalcpdf(kt,0.5)"))
        Assert.Contains("参数个数有误", Cmd.Run("kdesetparam(kt,[1,2])"))
    End Sub

    <Fact>
    Public Sub EllipseFitShowsTheWindowsCoefficients()
        ' x = 1 + 3cos(t)cos30 - sin(t)sin30, y = -2 + 3cos(t)sin30 + sin(t)cos30: in the window's
        ' s1x^2+s2y^2+2s3xy+2s4x+2s5y+s6 = 0, s2/s1 = 7/3, s3/s1 = -2/sqrt(3), s6/s1 = 11.952135.
        Cmd.Run("elr=[3.59807621135,-0.5;2.48356391649,-0.326967392524;0.5,-1.13397459622;-1.19067069768,-2.44828773608]")
        Cmd.Run("elr=[elr;-1.59807621135,-3.5;-0.483563916494,-3.67303260748;1.5,-2.86602540378;3.19067069768,-1.55171226392]")
        Dim f = Cmd.Open(Of Global.plugin.FormOptFun)(Cmd.Main().ToolStripMenuItem13)
        Try
            f.ComboBox_xy.Text = "elr"
            f.Button_run.PerformClick()
            Dim v = f.RichTextBox_tip.Lines.Where(Function(l) l.Contains("=")).ToDictionary(Function(l) l.Split("="c)(0).Trim, Function(l) Double.Parse(l.Split("="c)(1)))
            Assert.Equal(7 / 3, v("s2") / v("s1"), 6)
            Assert.Equal(-2 / Math.Sqrt(3), v("s3") / v("s1"), 6)
            Assert.Equal(11.952135, v("s6") / v("s1"), 5)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub LendingRateIsYearlyWhateverTheTimeUnit()
        ' 1000 lent, 1100 paid back after 12 months: 10% a year simple; 1210 after 24 months: 10%
        ' a year compound; 1100 after 365 days: 10% a year.
        Dim f = Cmd.Open(Of Global.plugin.FormMoney)(Cmd.Main().贷款计算)
        Try
            f.TabControl1.SelectedTab = f.TabPage2
            f.ComboBox_sumMoney.Text = "1000"
            f.ComboBox_ServceCharge.Text = "0"
            f.NumericUpDown_SumNum.Value = 1
            For Each c In {New String() {"1", "12", "1100", "10"}, New String() {"1", "24", "1210", "10"}, New String() {"2", "365", "1100", "10"}}
                f.ComboBox_timeType.SelectedIndex = CInt(c(0))
                f.RadioButton1.Checked = c(1) = "24"
                f.RadioButton_SimpleRate.Checked = c(1) <> "24"
                With f.ListView_calcRate.Items(0)
                    .SubItems(0).Text = c(1) : .SubItems(1).Text = "0" : .SubItems(2).Text = c(2)
                End With
                f.Button1.PerformClick()
                Assert.Equal(CDbl(c(3)), Double.Parse(f.TextBox_rRate.Text.TrimEnd("%"c)), 6)
            Next
        Finally
            f.Close()
        End Try
    End Sub
End Class
