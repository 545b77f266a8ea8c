Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Reflection

''' <summary>
''' Mechanics, image tools and utility windows: each test opens its window from the main window's
''' toolbar, 更多 menu or command line, fills it with input made here and checks the result worked
''' out apart from the program.
''' </summary>
Public Class UtilityWindowTests
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    Private Shared Function Field(obj As Object, name As String) As Object
        Return obj.GetType.GetField(name, Flags).GetValue(obj)
    End Function

    ''' <summary>
    ''' Raises a control's protected OnX event method, as the user's mouse or key does (without
    ''' handling other messages, so the real pointer's moves don't come in between).
    ''' </summary>
    Private Shared Sub Raise(c As Object, method As String, e As EventArgs)
        c.GetType.GetMethod(method, Flags, Nothing, {e.GetType}, Nothing).Invoke(c, {e})
    End Sub

    ''' <summary>
    ''' Puts the pointer on the control's point and raises the move there, so that the moves the
    ''' window server reports while the window handles messages agree with it.
    ''' </summary>
    Private Shared Sub MoveTo(c As Control, x As Integer, y As Integer)
        Cursor.Position = c.PointToScreen(New Point(x, y))
        Raise(c, "OnMouseMove", Mouse(x, y))
    End Sub

    Private Shared Function Mouse(x As Integer, y As Integer) As MouseEventArgs
        Return New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)
    End Function

    ''' <summary>Pumps the message loop until done is true, at most seconds long.</summary>
    Private Shared Function WaitFor(done As Func(Of Boolean), Optional seconds As Double = 30) As Boolean
        Dim sw = Diagnostics.Stopwatch.StartNew
        While Not done()
            If sw.Elapsed.TotalSeconds > seconds Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return True
    End Function

    ''' <summary>Answers a file dialog with the path its title asks for (any title when the key is "").</summary>
    Private Shared Function PickFile(paths As Dictionary(Of String, String)) As Func(Of Form, Boolean)
        Return Function(f As Form) As Boolean
                   Dim owner = f.GetType.GetField("owner", Flags)
                   If owner Is Nothing OrElse Not TypeOf owner.GetValue(f) Is FileDialog Then Return False
                   Dim d = owner.GetValue(f)
                   Dim path As String = Nothing
                   If Not paths.TryGetValue(f.Text, path) AndAlso Not paths.TryGetValue("", path) Then Return False
                   CType(GetType(FileDialog).GetField("fileNameComboBox", Flags).GetValue(d), ComboBox).Text = path
                   CType(GetType(FileDialog).GetField("openSaveButton", Flags).GetValue(d), Button).PerformClick()
                   Return True
               End Function
    End Function

    Private Shared Function PickFile(path As String) As Func(Of Form, Boolean)
        Return PickFile(New Dictionary(Of String, String) From {{"", path}})
    End Function

    ''' <summary>Answers the program's InputBoxStr window with text.</summary>
    Private Shared Function Answer(text As String) As Func(Of Form, Boolean)
        Return Function(f As Form) As Boolean
                   Dim box = f.Controls.OfType(Of TextBox).FirstOrDefault
                   If box IsNot Nothing Then box.Text = text
                   Return False
               End Function
    End Function

    Private Shared Function TempDir() As String
        Dim d = Path.Combine(Path.GetTempPath, "utilwin-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function

    ' ---------- 力学仿真: a plate in plane stress under uniaxial tension ----------
    <Fact>
    Public Sub FemPlateInTensionGivesUniformStrain()
        ' The toolbar button is hidden at start; the command opens the window.
        Cmd.Run("fem2dtool")
        Dim f = Application.OpenForms.OfType(Of Global.plugin.FormFEM2D).Single
        Dim d = TempDir()
        ' Two unit squares side by side (nodes 1-3 at y=0, 4-6 at y=1), E=1000, v=0.25, corners
        ' counter-clockwise.
        File.WriteAllText(Path.Combine(d, "n.txt"), "1,0,0" & vbLf & "2,1,0" & vbLf & "3,2,0" & vbLf & "4,0,1" & vbLf & "5,1,1" & vbLf & "6,2,1" & vbLf)
        File.WriteAllText(Path.Combine(d, "e.txt"), "1,5,4,1,2,1000,0.25" & vbLf & "2,6,5,2,3,1000,0.25" & vbLf)
        ' Left edge held in x, node 1 in y; 0.5 pulls at nodes 3 and 6: stress 1 on a unit section.
        File.WriteAllText(Path.Combine(d, "l.txt"), "1,1,0,0" & vbLf & "1,1,1,0" & vbLf & "1,4,0,0" & vbLf & "0,3,0,0.5" & vbLf & "0,6,0,0.5" & vbLf)
        Try
            Using dl As New Dialogs()
                f.TextBox_Thickss.Text = ""
                f.Button_Run.PerformClick()
                Assert.True(WaitFor(Function() dl.Texts.Count > 0))
                Assert.Contains("请填写模型厚度", dl.Texts(0))
            End Using
            Using dl As New Dialogs(PickFile(New Dictionary(Of String, String) From {
                    {"打开节点存储文件", Path.Combine(d, "n.txt")}, {"打开单元存储文件", Path.Combine(d, "e.txt")}, {"打开边界加载文件", Path.Combine(d, "l.txt")}}))
                f.Button_ImportNodeElement.PerformClick()
                f.Button_ImportLoad.PerformClick()
                f.TextBox_Thickss.Text = "1"
                f.RadioButton_IsStress.Checked = True
                f.Button_Run.PerformClick()
                Assert.Equal(3, dl.Texts.Count)
            End Using
            Dim nodes = CType(Field(f, "Node"), Global.plugin.Class_FEM_Node())
            ' Exact for bilinear elements: ux = x·σ/E, uy = -v·y·σ/E.
            For Each n In nodes
                Assert.Equal(n.x * 0.001, n.Ux, 9)
                Assert.Equal(-0.00025 * n.y, n.Uy, 9)
            Next
            ' σx = 1: εx = σ/E, von Mises σ, largest shear σ/2 in each element.
            For Each el In CType(Field(f, "Element"), Global.plugin.Class_FEM_Element())
                Assert.Equal({0.001, 1, 1, 0.5}, {el.Strain_X, el.Stress_X, el.StressMisses, el.StressMaxShear}.Select(Function(v) Math.Round(v, 9)))
            Next
            ' The same stretch given as displacements, ux = 0.001·x at every node (node 2 sits beside
            ' the held node 1): node 1 stays held and the strain is the same.
            File.WriteAllText(Path.Combine(d, "u.txt"), "1,1,0,0" & vbLf & "1,1,1,0" & vbLf & "1,4,0,0" & vbLf & "1,2,0,0.001" & vbLf & "1,5,0,0.001" & vbLf & "1,3,0,0.002" & vbLf & "1,6,0,0.002" & vbLf)
            Using dl As New Dialogs(PickFile(Path.Combine(d, "u.txt")))
                f.TabControl1.SelectedIndex = 0
                f.Button_ImportLoad.PerformClick()
                f.Button_Run.PerformClick()
                Assert.Equal(1, dl.Texts.Count)
            End Using
            For Each n In CType(Field(f, "Node"), Global.plugin.Class_FEM_Node())
                Assert.Equal(n.x * 0.001, n.Ux, 9)
                Assert.Equal(-0.00025 * n.y, n.Uy, 9)
            Next
            ' A thickness still being typed ("1e", which the filter keeps) is refused, not converted.
            Using dl As New Dialogs()
                f.TabControl1.SelectedIndex = 0
                f.TextBox_Thickss.Text = "1e"
                f.Button_Run.PerformClick()
                Assert.True(WaitFor(Function() dl.Texts.Count > 0))
                Assert.Contains("请填写模型厚度", dl.Texts(0))
            End Using
        Finally
            f.Close()
            Directory.Delete(d, True)
        End Try
    End Sub

    ' ---------- 图像处理: grey, rotate and zoom an image made in the window ----------
    Private Shared Function Layer0(f As Global.plugin.FormPS) As Bitmap
        Dim p = CType(Field(f, "Layer"), Global.plugin.Class_PS())(0)
        Return p.Bit(p.Bit_Current_Index)
    End Function

    <Fact>
    Public Sub ImageGreyRotateZoom()
        Dim f = Cmd.Open(Of Global.plugin.FormPS)(Cmd.Main().ToolStripMenuItem4)
        Try
            Using dl As New Dialogs(Answer("40,20"))
                f.新建ToolStripMenuItem.PerformClick()
            End Using
            ' The new image is filled with the pen colour, red.
            Assert.Equal(New Size(40, 20), Layer0(f).Size)
            Assert.Equal(Color.Red.ToArgb, Layer0(f).GetPixel(5, 5).ToArgb)
            ' Grey 0.299·255 = 76.
            f.执行ToolStripMenuItem.PerformClick()
            Assert.Equal(Color.FromArgb(76, 76, 76).ToArgb, Layer0(f).GetPixel(5, 5).ToArgb)
            ' A quarter turn of the 42 × 22 frame gives a 22 × 42 canvas; twice the size after.
            f.ToolStripMenuItem21.PerformClick()
            Assert.Equal(New Size(22, 42), Layer0(f).Size)
            f.ToolStripMenuItem13.PerformClick()
            Assert.Equal(New Size(44, 84), Layer0(f).Size)
            Using dl As New Dialogs(Answer("0.01"))
                f.其它ToolStripMenuItem.PerformClick()
                Assert.True(WaitFor(Function() dl.Texts.Any(Function(t) t.Contains("缩放超出范围"))))
            End Using
            Assert.Equal(New Size(44, 84), Layer0(f).Size)
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>Clicks the picture at (x, y), as a left click does; the tools use the point 4 px up-left.</summary>
    Private Shared Sub ClickPicture(f As Global.plugin.FormPS, x As Integer, y As Integer)
        Threading.Thread.Sleep(80)
        MoveTo(f.PictureBox_PS, x, y)
        Raise(f.PictureBox_PS, "OnMouseDown", Mouse(x, y))
        Raise(f.PictureBox_PS, "OnClick", EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub ImageReversedFillOnePointArrowClearGrey()
        Dim f = Cmd.Open(Of Global.plugin.FormPS)(Cmd.Main().ToolStripMenuItem4)
        Try
            Using dl As New Dialogs(Answer("40,20"))
                f.新建ToolStripMenuItem.PerformClick()
            End Using
            f.执行ToolStripMenuItem.PerformClick()
            ' A selection from (30,14) up-left to (10,4) is filled red like one made the other way.
            f.矩形ToolStripMenuItem.PerformClick()
            ClickPicture(f, 34, 18)
            ClickPicture(f, 14, 8)
            f.填充ToolStripMenuItem.PerformClick()
            Assert.Equal({Color.Red.ToArgb, Color.FromArgb(76, 76, 76).ToArgb}, {Layer0(f).GetPixel(20, 9).ToArgb, Layer0(f).GetPixel(5, 9).ToArgb})
            ' A multi-point arrow of one point draws nothing (and raises nothing).
            f.曲线箭头ToolStripMenuItem.PerformClick()
            f.开启ToolStripMenuItem5.PerformClick()
            ClickPicture(f, 20, 12)
            f.完毕绘制ToolStripMenuItem.PerformClick()
            Assert.Equal(2, CType(Field(f, "Layer"), Global.plugin.Class_PS())(0).Bit_Current_Index)
            ' Grey keeps a transparent image transparent.
            f.CheckBox_T.Checked = True
            Using dl As New Dialogs(Answer("40,20"))
                f.新建ToolStripMenuItem.PerformClick()
            End Using
            f.执行ToolStripMenuItem.PerformClick()
            Assert.Equal(0, Layer0(f).GetPixel(5, 5).A)
        Finally
            f.Close()
        End Try
    End Sub

    ' ---------- 证件制图: a 1-inch photo (25 × 35) cut from the image ----------
    <Fact>
    Public Sub CertificatePhotoKeepsRatio()
        Dim ps = Cmd.Open(Of Global.plugin.FormPS)(Cmd.Main().ToolStripMenuItem4)
        Try
            Using dl As New Dialogs(Answer("120,100"))
                ps.新建ToolStripMenuItem.PerformClick()
            End Using
            Dim f = Cmd.Open(Of Global.plugin.FormCertificate)(ps.证件制图ToolStripMenuItem)
            Try
                Using dl As New Dialogs()
                    f.ToolStripButton_Save.PerformClick()
                    Assert.True(WaitFor(Function() dl.Texts.Count > 0))
                    Assert.Contains("没有正确选取截图区域", dl.Texts(0))
                End Using
                Assert.NotNull(f.PictureBox_Img.Image)
                ' The corner 8 px up-left of the pointer: first (10,10), then 40 px to the right.
                Threading.Thread.Sleep(80)
                MoveTo(f.PictureBox_Img, 18, 18)
                Raise(f.PictureBox_Img, "OnMouseClick", Mouse(18, 18))
                Threading.Thread.Sleep(80)
                MoveTo(f.PictureBox_Img, 58, 90)
                Raise(f.PictureBox_Img, "OnMouseClick", Mouse(58, 90))
                ' 40 px wide at 25:35 gives 56 px high, from the corner (10,10). (Saving goes through
                ' Mono's file dialog, which under a test sometimes never returns, so the cut is read
                ' where the program keeps it for saving.)
                Assert.Equal({10, 10, 40, 56}, {CInt(Field(f, "topX_")), CInt(Field(f, "topY_")), CInt(Field(f, "width_")), CInt(Field(f, "height_"))})
            Finally
                f.Close()
            End Try
        Finally
            ps.Close()
        End Try
    End Sub

    ' ---------- 颜色标签: label points of an image by colour ----------
    <Fact>
    Public Sub ColourLabelsSavePointsAndColours()
        Dim f = Cmd.Open(Of Global.plugin.FormImageLabel)(Cmd.Main().ToolStripMenuItem9)
        Dim d = TempDir()
        Dim img = Path.Combine(d, "two.png")
        Dim txt = Path.Combine(d, "labels.txt")
        ' 24-bit RGB, as most PNGs are.
        Using b As New Bitmap(60, 40, Imaging.PixelFormat.Format24bppRgb)
            Using g = Graphics.FromImage(b)
                g.Clear(Color.Red)
                g.FillRectangle(Brushes.Blue, 30, 0, 30, 40)
            End Using
            b.Save(img, Imaging.ImageFormat.Png)
        End Using
        Try
            Using dl As New Dialogs()
                f.ToolStripButton_Save.PerformClick()
                Assert.True(WaitFor(Function() dl.Texts.Count > 0))
                Assert.Contains("当前没有数据可以保存", dl.Texts(0))
            End Using
            Using dl As New Dialogs(PickFile(img))
                f.ToolStripButton_Open.PerformClick()
            End Using
            ' The image is drawn on the screen.
            f.PictureBox_Src.Refresh()
            Using shot = New Global.plugin.ClassMatrix().ImageCaptureScreen(f.PictureBox_Src.PointToScreen(Point.Empty).X + 5, f.PictureBox_Src.PointToScreen(Point.Empty).Y + 5, 1, 1)
                Assert.Equal(Color.Red.ToArgb, shot.GetPixel(0, 0).ToArgb)
            End Using
            ' The point sampled is 10 px up-left of the pointer.
            Threading.Thread.Sleep(80)
            f.NumericUpDown_Label.Value = 1
            MoveTo(f.PictureBox_Src, 30, 30)
            Raise(f.PictureBox_Src, "OnClick", EventArgs.Empty)
            f.NumericUpDown_Label.Value = 2
            Threading.Thread.Sleep(80)
            MoveTo(f.PictureBox_Src, 50, 25)
            Raise(f.PictureBox_Src, "OnClick", EventArgs.Empty)
            Using dl As New Dialogs(PickFile(txt))
                f.ToolStripButton_Save.PerformClick()
            End Using
            Dim lines = File.ReadAllLines(txt).Skip(1).Select(Function(l) l.Replace(" ", "")).ToArray
            Assert.Equal({"1,20,20,255,0,0", "2,40,15,0,0,255"}, lines)
        Finally
            f.Close()
            Directory.Delete(d, True)
        End Try
    End Sub

    ' ---------- 思维图形: a mind map with one child, saved as Markdown ----------
    <Fact>
    Public Sub MindMapAddsNodeAndSavesMarkdown()
        Cmd.Main().ToolStripMenuItem7.PerformClick()
        Application.DoEvents()
        Dim f = Application.OpenForms.Cast(Of Form).Last(Function(x) x.Text = "Mind Map")
        Dim d = TempDir()
        Try
            Dim panel = f.Controls.OfType(Of Panel).Single
            Dim pic = panel.Controls.OfType(Of PictureBox).Single
            Dim edit = panel.Controls.OfType(Of RichTextBox).Single
            Dim menu = pic.ContextMenuStrip
            ' The root is the only node, in the middle of the picture.
            Raise(pic, "OnMouseMove", Mouse(pic.Image.Width \ 2, pic.Image.Height \ 2))
            Raise(menu, "OnOpening", New ComponentModel.CancelEventArgs)
            menu.Items.Cast(Of ToolStripItem).Single(Function(i) i.Text = "添加节点").PerformClick()
            Assert.True(edit.Visible)
            edit.Text = "子题"
            edit.SelectionStart = edit.TextLength
            Raise(edit, "OnKeyDown", New KeyEventArgs(Keys.Enter))
            Dim md = Path.Combine(d, "map.md")
            Using dl As New Dialogs(PickFile(md))
                menu.Items.Cast(Of ToolStripItem).Single(Function(i) i.Text = "保存").PerformClick()
            End Using
            Assert.Equal({"# 主题", "- 子题"}, File.ReadAllLines(md))
            Dim bad = Path.Combine(d, "bad.mind")
            File.WriteAllText(bad, "not a map")
            Using dl As New Dialogs(PickFile(bad))
                menu.Items.Cast(Of ToolStripItem).Single(Function(i) i.Text = "导入").PerformClick()
                Assert.True(WaitFor(Function() dl.Texts.Any(Function(t) t.Contains("数据文件有误"))))
            End Using
            ' A map file whose header is right but whose data breaks off is refused too.
            File.WriteAllBytes(bad, {20, 20, 12, 19, 0, 1})
            Using dl As New Dialogs(PickFile(bad))
                menu.Items.Cast(Of ToolStripItem).Single(Function(i) i.Text = "导入").PerformClick()
                Assert.True(WaitFor(Function() dl.Texts.Any(Function(t) t.Contains("数据文件有误"))))
            End Using
            ' Dragging the empty panel moves the picture, also after a pause longer than 64 ms.
            Dim left0 = pic.Left
            Cursor.Position = panel.PointToScreen(New Point(2, 2))
            Raise(panel, "OnMouseDown", Mouse(2, 2))
            Threading.Thread.Sleep(100)
            MoveTo(panel, 32, 2)
            Raise(panel, "OnMouseUp", Mouse(32, 2))
            Assert.Equal(left0 + 30, pic.Left)
        Finally
            f.Close()
            Directory.Delete(d, True)
        End Try
    End Sub

    ' ---------- 单位换算: temperatures, a unit file's lengths and number bases ----------
    <Fact>
    Public Sub UnitConversionTemperatureLengthAndRadix()
        Dim f = Cmd.Open(Of Global.plugin.FormUnitConversion)(Cmd.Main().单位换算ToolStripMenuItem)
        Try
            Dim boxes = CType(Field(f, "TextBox_obj"), TextBox())
            f.TextBox1.Text = "100"
            Assert.Equal(212, Double.Parse(boxes(1).Text), 9)
            Assert.Equal(373.15, Double.Parse(boxes(4).Text), 9)
            ' Calculator\Unit.ini: 长度 is the first entry after the three built-in modes.
            f.ComboBox1.SelectedIndex = 3
            boxes(1).Text = "2"
            Assert.Equal(2000, Double.Parse(boxes(0).Text), 6)
            Assert.Equal(200000, Double.Parse(boxes(2).Text), 4)
            f.ComboBox1.SelectedIndex = 2
            f.TextBox_10.Text = "255"
            Assert.Equal("FF", f.TextBox_16.Text.ToUpper)
            Assert.Equal("11111111", f.TextBox_2.Text)
            ' Not a number: the other bases are cleared.
            f.TextBox_10.Text = "12x"
            Assert.Equal("", f.TextBox_16.Text)
            Assert.Equal("", f.TextBox_2.Text)
        Finally
            f.Close()
        End Try
    End Sub

    ' ---------- 单位量纲: derived quantities follow the base units ----------
    <Fact>
    Public Sub DimensionsFollowBaseUnits()
        Dim f = Cmd.Open(Of Global.plugin.FormDimensionless)(Cmd.Main().UnitDLess)
        Try
            ' km and h: 1 Pa = 1 kg/(m·s²) = 1000 · 3600² kg/(km·h²). The window starts on the unit
            ' nearest 1: MPa for pressure, J for energy (kJ gives 0.01296).
            f.ComboBox_Length.SelectedIndex = 3
            f.ComboBox_Time.SelectedIndex = 2
            Assert.Equal("MPa", f.Obj(2).Combox.Text)
            Assert.Equal(12960, Double.Parse(f.Obj(2).TextBox.Text), 4)
            Assert.Equal("J", f.Obj(3).Combox.Text)
            Assert.Equal(12.96, Double.Parse(f.Obj(3).TextBox.Text), 6)
            ' Without matching, the unit chosen stays: Pa.
            f.CheckBox_Match.Checked = False
            f.Obj(2).Combox.SelectedIndex = 0
            Assert.Equal(1.296, Double.Parse(f.Obj(2).TextBox.Text) / 10000000000.0, 6)
        Finally
            f.Close()
        End Try
    End Sub

    ' ---------- 串口调试: send to and receive from a pseudo-terminal pair ----------
    <Fact>
    Public Sub SerialPortSendsAndReceives()
        Dim d = TempDir()
        Dim portA = Path.Combine(d, "ttyA"), portB = Path.Combine(d, "ttyB")
        Dim socat = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("socat",
            "pty,raw,echo=0,link=" & portA & " pty,raw,echo=0,link=" & portB) With {.UseShellExecute = False})
        Dim f As Global.plugin.FormCom = Nothing
        Try
            Assert.True(WaitFor(Function() File.Exists(portA) AndAlso File.Exists(portB), 30))
            f = Cmd.Open(Of Global.plugin.FormCom)(Cmd.Main().串口调试ToolStripMenuItem)
            f.ComboBox_com.SelectedIndex = f.ComboBox_com.Items.Add(portA)
            Using dl As New Dialogs()
                f.Button_open.PerformClick()
                Assert.True(WaitFor(Function() dl.Texts.Count > 0), "no answer to opening the port")
                Assert.Contains("开启串口成功", dl.Texts(0))
            End Using
            ' Apart for reading and writing: one stream's buffer would send back what it read.
            Using dev As New FileStream(portB, FileMode.Open, FileAccess.Read, FileShare.ReadWrite),
                  devOut As New FileStream(portB, FileMode.Open, FileAccess.Write, FileShare.ReadWrite)
                ' The Modbus frame and its CRC (84 0A, worked out by hand in the code's notes).
                f.RichTextBox_Send.Text = "01 03 00 00 00 01"
                f.ModubusCRC16校验ToolStripMenuItem.PerformClick()
                Assert.Contains("校验字节: 84 0A", f.RichTextBox_get.Text)
                f.Button_send.PerformClick()
                Dim buf(15) As Byte
                Dim got As New List(Of Byte)
                Dim reader = Threading.Tasks.Task.Run(Sub()
                                                          While got.Count < 6
                                                              Dim n = dev.Read(buf, 0, buf.Length)
                                                              If n <= 0 Then Exit While
                                                              SyncLock got : got.AddRange(buf.Take(n)) : End SyncLock
                                                          End While
                                                      End Sub)
                Assert.True(reader.Wait(30000), "nothing reached the device")
                Assert.Equal(New Byte() {1, 3, 0, 0, 0, 1}, got.ToArray)
                devOut.Write(New Byte() {&HA, &HB, &HFF}, 0, 3)
                devOut.Flush()
                Assert.True(WaitFor(Function() f.RichTextBox_get.Text.Contains("接收字节内容:0A 0B FF"), 30), f.RichTextBox_get.Text)
            End Using
            Using dl As New Dialogs()
                f.RichTextBox_Send.Text = "01 G2"
                f.Button_send.PerformClick()
                f.Button_close.PerformClick()
                Assert.True(WaitFor(Function() dl.Texts.Count >= 2))
                Assert.Contains("数据有误", dl.Texts(0))
                Assert.Contains("关闭串口成功", dl.Texts(1))
            End Using
        Finally
            If f IsNot Nothing Then f.Close()
            If Not socat.HasExited Then socat.Kill()
            socat.WaitForExit(2000)
            Directory.Delete(d, True)
        End Try
    End Sub

    ' ---------- 网络调试: a TCP exchange with a peer on loopback ----------
    <Fact>
    Public Sub NetworkSendsTcpAndShowsReply()
        Dim server As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        server.Start()
        Dim port = CType(server.LocalEndpoint, Net.IPEndPoint).Port
        ' The peer answers each request with its bytes reversed.
        Dim peer = Threading.Tasks.Task.Run(Sub()
                                                Try
                                                    Using c = server.AcceptTcpClient()
                                                        Dim s = c.GetStream
                                                        Dim b(63) As Byte
                                                        Dim n = s.Read(b, 0, b.Length)
                                                        Dim r = b.Take(n).Reverse.ToArray
                                                        s.Write(r, 0, r.Length)
                                                    End Using
                                                Catch ex As Exception
                                                End Try
                                            End Sub)
        Dim f = Cmd.Open(Of Global.plugin.FormWeb)(Cmd.Main().ToolStripMenuItem_web)
        Try
            f.ComboBox_Method.SelectedIndex = 2
            f.ComboBox_time.SelectedIndex = 4
            f.RadioButton16.Checked = True
            f.CheckBox_res16.Checked = True
            f.RichTextBox_input.Text = "01, 02 1f"
            Using dl As New Dialogs()
                f.ComboBox_links.Text = ""
                f.Button_run.PerformClick()
                Assert.True(WaitFor(Function() dl.Texts.Count > 0))
                Assert.Contains("链接不能为空", dl.Texts(0))
            End Using
            f.ComboBox_links.Text = "127.0.0.1:" & port
            f.Button_run.PerformClick()
            Assert.True(WaitFor(Function() f.Label_disp.Text = "结束执行"))
            Assert.Contains("成功", f.RichTextBox_res.Text)
            Assert.Contains("1f 2 1", f.RichTextBox_res.Text)
        Finally
            f.Close()
            server.Stop()
            peer.Wait(2000)
        End Try
    End Sub

    ' ---------- 网络调试: the TCP connection is closed once the reply is read ----------
    <Fact>
    Public Sub NetworkClosesTcpConnectionAfterReply()
        Dim server As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        server.Start()
        Dim port = CType(server.LocalEndpoint, Net.IPEndPoint).Port
        ' The peer answers, then waits up to 10 s for the program to close its end (Read gives 0).
        Dim closed = Threading.Tasks.Task.Run(Function()
                                                  Try
                                                      Using c = server.AcceptTcpClient()
                                                          Dim s = c.GetStream
                                                          Dim b(63) As Byte
                                                          s.Read(b, 0, b.Length)
                                                          s.Write(New Byte() {7}, 0, 1)
                                                          s.ReadTimeout = 10000
                                                          Return s.Read(b, 0, b.Length) = 0
                                                      End Using
                                                  Catch ex As Exception
                                                      Return False
                                                  End Try
                                              End Function)
        Dim f = Cmd.Open(Of Global.plugin.FormWeb)(Cmd.Main().ToolStripMenuItem_web)
        Try
            f.ComboBox_Method.SelectedIndex = 2
            f.ComboBox_time.SelectedIndex = 4
            f.RadioButton16.Checked = True
            f.CheckBox_res16.Checked = True
            f.RichTextBox_input.Text = "01"
            f.ComboBox_links.Text = "127.0.0.1:" & port
            f.Button_run.PerformClick()
            Assert.True(WaitFor(Function() f.Label_disp.Text = "结束执行"))
            Assert.Contains("成功", f.RichTextBox_res.Text)
            Assert.True(closed.Wait(15000) AndAlso closed.Result)
        Finally
            f.Close()
            server.Stop()
        End Try
    End Sub

    ' ---------- 网络调试, Web: a popup while the status bar holds no link ----------
    <Fact>
    Public Sub NetworkWebPopupWithoutLinkIsDropped()
        ' The browser window that the Web method opens sends a page's popup to the link shown in its
        ' status bar; with none shown (an empty status text) the popup is cancelled and the page stays.
        Using web As New WebBrowser
            Dim e As New ComponentModel.CancelEventArgs
            GetType(Global.plugin.ModuleFun2).GetMethod("WebNewWindow", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, {web, e})
            Assert.True(e.Cancel)
            Assert.Null(web.Url)
        End Using
    End Sub

    ' ---------- download row: a request that fails ----------
    <Fact>
    Public Sub DownloadShowsFailureOfTheRequest()
        ' Nothing listens on the port, so the request is refused; the row's percentage gives way
        ' to 失败.
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        Dim f As New Form
        Dim p As New Panel With {.Dock = DockStyle.Fill}
        f.Controls.Add(p)
        f.Show()
        Try
            Dim d As New Global.plugin.ClassDownFile With {.mainForm = f, .mainPanel = p, .x = 10, .y = 10,
                .downLink = "http://127.0.0.1:" & port & "/a.bin", .saveFile = Path.Combine(Path.GetTempPath(), "down_a.bin")}
            d.Load()
            Assert.Equal("  0%", d.label2.Text)
            Dim t As New Threading.Thread(AddressOf d.run)
            t.Start()
            Assert.True(WaitFor(Function() d.label2.Text = "失败", 10), d.label2.Text)
            t.Join()
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Starts a server on 127.0.0.1 that answers each request with reply after delay ms and counts
    ''' the requests in count; the caller closes it.
    ''' </summary>
    Private Shared Function Serve(reply As String, delay As Integer, count As Action) As Net.HttpListener
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        Dim server As New Net.HttpListener()
        server.Prefixes.Add("http://127.0.0.1:" & port & "/")
        server.Start()
        Dim handle As AsyncCallback = Nothing
        handle = Sub(ar)
                     Try
                         Dim c = server.EndGetContext(ar)
                         server.BeginGetContext(handle, Nothing)
                         count()
                         Threading.Thread.Sleep(delay)
                         Dim b = Text.Encoding.UTF8.GetBytes(reply)
                         c.Response.OutputStream.Write(b, 0, b.Length)
                         c.Response.Close()
                     Catch ex As Exception
                     End Try
                 End Sub
        server.BeginGetContext(handle, Nothing)
        Return server
    End Function

    ' ---------- 网络调试: repeated HTTP requests, each answered with an empty body ----------
    <Fact>
    Public Sub NetworkRepeatsHttpGetWithEmptyReplies()
        Dim n = 0
        Dim server = Serve("", 0, Sub() Threading.Interlocked.Increment(n))
        Dim f = Cmd.Open(Of Global.plugin.FormWeb)(Cmd.Main().ToolStripMenuItem_web)
        Try
            ' GET, 1000ms, five tries, results appended.
            f.ComboBox_Method.SelectedIndex = 0
            f.ComboBox_time.SelectedIndex = 4
            f.ComboBox_tryNum.SelectedIndex = 1
            f.CheckBox_append.Checked = True
            f.RichTextBox_input.Text = ""
            f.ComboBox_links.Text = server.Prefixes.First
            f.Button_run.PerformClick()
            Assert.True(WaitFor(Function() f.Label_disp.Text = "结束执行"))
            Assert.Equal(5, n)
            Assert.Equal(5, f.RichTextBox_res.Text.Split({"成功"}, StringSplitOptions.None).Length - 1)
        Finally
            f.Close()
            server.Close()
        End Try
    End Sub

    ' ---------- 股票观察: stop while the first data source is fetched ----------
    <Fact>
    Public Sub StockUpdateStopsBeforeTheNextSource()
        ' Every source answers empty, after 300 ms: without stop each one is tried in turn.
        Dim n = 0
        Dim server = Serve("", 300, Sub() Threading.Interlocked.Increment(n))
        Global.plugin.My.Settings.StockServer = server.Prefixes.First
        Dim f = Cmd.Open(Of Global.plugin.FormStock)(Cmd.Main().ToolStripMenuItem16)
        Try
            f.TabControl_Stock.SelectedTab = f.TabPage2
            f.Button_updateStart.PerformClick()
            f.Button_updateStop.PerformClick()
            Assert.True(WaitFor(Function() Not f.IsRun()))
            Assert.Equal(1, n)
        Finally
            f.Close()
            Global.plugin.My.Settings.StockServer = ""
            server.Close()
        End Try
    End Sub

    ' ---------- 关于程序: the update check through a proxy typed with its scheme ----------
    <Fact>
    Public Sub UpdateCheckTakesProxyWithScheme()
        ' The proxy is a peer on loopback that answers every request with a page that lists no
        ' newer version.
        Dim proxy As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        proxy.Start()
        Dim port = CType(proxy.LocalEndpoint, Net.IPEndPoint).Port
        Dim peer = Threading.Tasks.Task.Run(Sub()
                                                Try
                                                    While True
                                                        Using c = proxy.AcceptTcpClient()
                                                            Dim s = c.GetStream
                                                            Dim req As New Text.StringBuilder
                                                            Dim b(4095) As Byte
                                                            Do
                                                                Dim k = s.Read(b, 0, b.Length)
                                                                If k <= 0 Then Exit Do
                                                                req.Append(Text.Encoding.ASCII.GetString(b, 0, k))
                                                            Loop Until req.ToString.Contains(vbCrLf & vbCrLf)
                                                            Dim body = "<html>no download</html>"
                                                            Dim r = Text.Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf & body)
                                                            s.Write(r, 0, r.Length)
                                                        End Using
                                                    End While
                                                Catch ex As Exception
                                                End Try
                                            End Sub)
        Dim ini = Cmd.Main().ApplicationDirectoryName & "proxy.ini"
        Dim kept = If(File.Exists(ini), File.ReadAllText(ini), Nothing)
        File.Delete(ini)
        Dim f = Cmd.Open(Of Global.plugin.FormDescription)(Cmd.Main().关于程序ToolStripMenuItem)
        Try
            ' Set a proxy: yes; then the proxy, typed with its scheme.
            Dim typed = Answer("http://127.0.0.1:" & port)
            Dim answers = Function(w As Form) As Boolean
                              Dim yes = w.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Yes")
                              If yes Is Nothing Then Return typed(w)
                              yes.PerformClick()
                              Return True
                          End Function
            Using dl As New Dialogs(answers)
                Raise(f.LinkLabel3, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(f.LinkLabel3.Links(0)))
                Assert.Contains("当前已经是最新版本", dl.Texts.Last)
            End Using
            Assert.Equal("http://127.0.0.1:" & port, File.ReadAllText(ini))
            ' Once saved, the proxy is read back from proxy.ini.
            Using dl As New Dialogs()
                Raise(f.LinkLabel3, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(f.LinkLabel3.Links(0)))
                Assert.Contains("当前已经是最新版本", dl.Texts.Last)
            End Using
        Finally
            f.Close()
            proxy.Stop()
            peer.Wait(2000)
            File.Delete(ini)
            If kept IsNot Nothing Then File.WriteAllText(ini, kept)
        End Try
    End Sub

    ' ---------- 文本查找替换: find and replace in the text box ----------
    <Fact>
    Public Sub FindAndReplaceInText()
        Dim f = Cmd.Open(Of Global.plugin.Form_Reg)(Cmd.Main().ToolStripButton_查找)
        Try
            f.RichTextBox_Text.Text = "a1 b22 c333"
            f.RichTextBox_Reg.Text = "\d+"
            f.TabControl_Main.SelectedIndex = 0
            f.Button_Apply.PerformClick()
            Dim found = f.ListView_Reg.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text & "@" & i.SubItems(2).Text)
            Assert.Equal({"1@1", "22@4", "333@8"}, found.ToArray)
            f.TabControl_Main.SelectedIndex = 1
            f.RadioButton1.Checked = True
            f.RichTextBox_Rep.Text = "<#s>"
            f.Button_Apply.PerformClick()
            Assert.Equal("a<1> b<22> c<333>", f.RichTextBox_Text.Text)
            Using dl As New Dialogs()
                f.RichTextBox_Reg.Text = "(\d"
                f.Button_Apply.PerformClick()
                Assert.True(WaitFor(Function() dl.Texts.Count > 0))
                Assert.Contains("正则表达式有误", dl.Texts(0))
            End Using
            Assert.Equal("a<1> b<22> c<333>", f.RichTextBox_Text.Text)
        Finally
            f.Close()
        End Try
    End Sub

    ' ---------- 查找替换 (files): find and replace across the .txt files of a folder ----------
    <Fact>
    Public Sub FindAndReplaceAcrossFiles()
        Dim d = TempDir()
        File.WriteAllText(Path.Combine(d, "a.txt"), "x=1" & vbLf & "y=22" & vbLf)
        File.WriteAllText(Path.Combine(d, "b.txt"), "z=333" & vbLf)
        File.WriteAllText(Path.Combine(d, "c.log"), "w=4444" & vbLf)
        Dim f = Cmd.Open(Of Global.plugin.FormRegFile)(Cmd.Main().ToolStripMenuItem5)
        Try
            ' The add-folder dialog: the folder, *.txt, confirm.
            Using dl As New Dialogs(Function(w As Form) As Boolean
                                        Dim add = TryCast(w, Global.plugin.FormAddFile)
                                        If add Is Nothing Then Return False
                                        add.TextBox_dir.Text = d
                                        add.ComboBox_type.SelectedItem = "*.txt"
                                        add.Button2.PerformClick()
                                        Return True
                                    End Function)
                f.ToolStripMenuItem1.PerformClick()
            End Using
            Assert.Equal({"a.txt", "b.txt"}, f.ListView_File.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text).OrderBy(Function(s) s).ToArray)
            Dim running = Function() CBool(Field(f, "vIsRun_"))
            f.RichTextBox_Reg.Text = "\d+"
            f.TabControl_Main.SelectedTab = f.TabPage_Find
            f.Button_Apply.PerformClick()
            Assert.True(WaitFor(Function() Not running()))
            Assert.Equal({"1", "22", "333"}, f.ListView_Reg.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text).OrderBy(Function(s) s).ToArray)
            f.TabControl_Main.SelectedTab = f.TabPage_Replace
            f.RadioButton1.Checked = True
            f.RichTextBox_Rep.Text = "[#s]"
            f.Button_Apply.PerformClick()
            Assert.True(WaitFor(Function() Not running()))
            Assert.Equal({"x=[1]", "y=[22]"}, File.ReadAllLines(Path.Combine(d, "a.txt")))
            Assert.Equal({"z=[333]"}, File.ReadAllLines(Path.Combine(d, "b.txt")))
            Assert.Equal("w=4444" & vbLf, File.ReadAllText(Path.Combine(d, "c.log")))
            ' A whole-text run (a pattern with "\n") skips a listed file that is gone.
            File.Delete(Path.Combine(d, "b.txt"))
            f.RichTextBox_Reg.Text = "\d+]\n"
            f.TabControl_Main.SelectedTab = f.TabPage_Find
            f.Button_Apply.PerformClick()
            Assert.True(WaitFor(Function() Not running()))
            Assert.Equal(2, f.ListView_Reg.Items.Count)
            Using dl As New Dialogs()
                f.RichTextBox_Reg.Text = "[1"
                f.Button_Apply.PerformClick()
                Assert.True(WaitFor(Function() dl.Texts.Count > 0))
                Assert.Contains("正则表达式出错", dl.Texts(0))
            End Using
            Assert.False(running())
        Finally
            f.Close()
            Directory.Delete(d, True)
        End Try
    End Sub

    ' ---------- 数独游戏: solve a puzzle ----------
    <Fact>
    Public Sub SudokuSolves()
        Dim puzzle = {"53..7....", "6..195...", ".98....6.", "8...6...3", "4..8.3..1", "7...2...6", ".6....28.", "...419..5", "....8..79"}
        Dim solution = {"534678912", "672195348", "198342567", "859761423", "426853791", "713924856", "961537284", "287419635", "345286179"}
        Dim f = Cmd.Open(Of Global.plugin.FormGame)(Cmd.Main().ToolStripMenuItem3)
        Try
            Dim cells = CType(Field(f, "TextBox"), TextBox(,))
            For i = 0 To 8
                For j = 0 To 8
                    cells(i, j).Text = If(puzzle(i)(j) = "."c, "", puzzle(i)(j).ToString)
                Next
            Next
            f.Button_Solve.PerformClick()
            For i = 0 To 8
                Assert.Equal(solution(i), String.Concat(Enumerable.Range(0, 9).Select(Function(j) cells(i, j).Text)))
            Next
            ' A 0 typed into a cell is no digit of the game: the cell stays empty.
            cells(0, 2).Text = "0"
            Assert.Equal("", cells(0, 2).Text)
            ' Two 5s in the first row cannot be solved.
            cells(0, 2).Text = "5"
            For j = 3 To 8 : cells(0, j).Text = "" : Next
            Using dl As New Dialogs()
                f.Button_Solve.PerformClick()
                Assert.True(WaitFor(Function() dl.Texts.Count > 0))
                Assert.Contains("与其他数字冲突", dl.Texts(0))
            End Using
        Finally
            f.Close()
        End Try
    End Sub

    ' ---------- 表格数据转换: a table with axis row and column becomes (row, column, value) rows ----------
    <Fact>
    Public Sub TableConversionLeavesMainWindowEnabled()
        Dim main = Cmd.Main()
        Using dl As New Dialogs(Function(w As Form) As Boolean
                                    Dim t = TryCast(w, Global.plugin.FormDataTable)
                                    If t Is Nothing Then Return False
                                    Dim g = t.DataGridView_
                                    g(1, 0).Value = "1" : g(2, 0).Value = "2"
                                    g(0, 1).Value = "10" : g(1, 1).Value = "3" : g(2, 1).Value = "4"
                                    t.Button_OK.PerformClick()
                                    Return True
                                End Function)
            Cmd.Run("datafrom3dtable()")
        End Using
        Assert.Equal(New Double(,) {{10, 1, 3}, {10, 2, 4}}, Cmd.Matrix("ans"))
        ' The modal dialog hands the main window back (Mono's own window state).
        Dim xplat = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUI")
        Assert.True(CBool(xplat.GetMethod("IsEnabled", BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(Nothing, {main.Handle})))
    End Sub

    ' ---------- 窗口捕获: the window under a point and its children ----------
    <Fact>
    Public Sub CaptureFindsWindowUnderPoint()
        Dim main = Cmd.Main()
        Dim f = Cmd.Open(Of Global.plugin.FormCapture)(main.ToolStripMenuItem20)
        Try
            Dim tree = f.TreeView_.Bounds
            f.Button_cap.PerformClick()
            Application.DoEvents()
            Assert.True(f.PictureBox_.Visible)
            ' The point looked at is 20 px up-left of the pointer: the middle of the command box.
            Dim target = main.RichTextBox_math1
            Dim p = target.PointToScreen(New Point(target.Width \ 2, target.Height \ 2))
            MoveTo(f.PictureBox_, p.X + 20, p.Y + 20)
            ' Pressed there: the picture holds the mouse while its click hides the form.
            f.PictureBox_.Capture = True
            Raise(f.PictureBox_, "OnClick", EventArgs.Empty)
            ' The window comes back with its tree where it was.
            Assert.True(f.TreeView_.Visible)
            Assert.Equal(tree, f.TreeView_.Bounds)
            Assert.Equal(1, f.TreeView_.Nodes.Count)
            Dim root = f.TreeView_.Nodes(0).Text
            Assert.StartsWith("句柄:", root)
            Dim handle = New IntPtr(Long.Parse(root.Substring(3, root.IndexOf(","c) - 3)))
            Dim c = Control.FromChildHandle(handle)
            Assert.Same(target, c)
            Assert.Contains("可见:True", root)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub CaptureListsEachChildWindowOnce()
        ' A panel holding a panel holding a button: the point looked at is the outer panel's free corner.
        Dim w As New Form With {.Width = 300, .Height = 200, .TopMost = True}
        Dim outer As New Panel With {.Dock = DockStyle.Fill}
        Dim inner As New Panel With {.Left = 100, .Top = 60, .Width = 120, .Height = 80}
        Dim btn As New Button With {.Text = "b"}
        inner.Controls.Add(btn) : outer.Controls.Add(inner) : w.Controls.Add(outer)
        w.Show()
        Application.DoEvents()
        Dim f = Cmd.Open(Of Global.plugin.FormCapture)(Cmd.Main().ToolStripMenuItem20)
        Try
            f.Button_cap.PerformClick()
            Application.DoEvents()
            Dim p = outer.PointToScreen(New Point(20, 20))
            MoveTo(f.PictureBox_, p.X + 20, p.Y + 20)
            f.PictureBox_.Capture = True
            Raise(f.PictureBox_, "OnClick", EventArgs.Empty)
            Dim texts As New List(Of String)
            Dim walk As Action(Of TreeNodeCollection) = Sub(ns)
                                                            For Each n As TreeNode In ns
                                                                texts.Add(n.Text.Substring(0, n.Text.IndexOf(","c)))
                                                                walk(n.Nodes)
                                                            Next
                                                        End Sub
            walk(f.TreeView_.Nodes)
            Assert.Contains("句柄:" & btn.Handle.ToString(), texts)
            Assert.Equal(texts.Count, texts.Distinct().Count())
        Finally
            f.Close()
            w.Close()
        End Try
    End Sub

    <Fact>
    Public Sub CodeEditorEqualsKeyLeavesOneEquals()
        Dim f = Cmd.Open(Of Global.plugin.FormProgram)(Cmd.Main().ToolStripButton_代码编辑)
        Try
            f.RichTextBox_Code.Text = "qz" : f.RichTextBox_Code.SelectionStart = 2
            Dim e As New KeyEventArgs(Keys.Oemplus)
            Raise(f.RichTextBox_Code, "OnKeyDown", e)
            Assert.StartsWith("qz = ", f.RichTextBox_Code.Text) : Assert.True(e.SuppressKeyPress)
        Finally
            f.Close()
        End Try
    End Sub
End Class
