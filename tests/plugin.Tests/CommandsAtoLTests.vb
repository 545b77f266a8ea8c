Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Commands whose names start with a to l, one test per job, typed into the command box of the
''' main window and run as Enter runs them. Expected values are worked out independently (by hand,
''' closed forms or md5sum/sha256sum of the same bytes).
''' </summary>
Public Class CommandsAtoLTests
    Private Shared Sub Near(expected As Double, actual As Double, Optional tol As Double = 0.000000001)
        Assert.True(Math.Abs(expected - actual) <= tol * Math.Max(1, Math.Abs(expected)), $"expected {expected}, got {actual}")
    End Sub

    Private Shared Sub NearAll(expected As Double(), actual As Double(,), Optional tol As Double = 0.000000001)
        Dim v = actual.Cast(Of Double).ToArray
        Assert.Equal(expected.Length, v.Length)
        For i = 0 To v.Length - 1 : Near(expected(i), v(i), tol) : Next
    End Sub

    Private Shared Function TempDir() As String
        Dim d = Path.Combine(Path.GetTempPath, "cmdAtoL_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function

    ' ---- commands a to e ----

    <Fact>
    Public Sub MatrixAlgebra()
        Cmd.Run("ma=[1,2;3,4]")
        Cmd.Run("r1=adj(ma)") : NearAll({4, -2, -3, 1}, Cmd.Matrix("r1"))
        ' 1-norm: ||A||1 = 6, ||A^-1||1 = 3.5; 2-norm: ratio of the singular values
        Cmd.Run("r2=cond(ma)") : Near(21, Cmd.Matrix("r2")(0, 0))
        Cmd.Run("r3=cond2(ma)") : Near(Math.Sqrt((15 + Math.Sqrt(221)) / (15 - Math.Sqrt(221))), Cmd.Matrix("r3")(0, 0))
        Cmd.Run("r4=colmul(ma)") : NearAll({3, 8}, Cmd.Matrix("r4"))
        Cmd.Run("r5=convolution(ma,ma)") : NearAll({1, 4, 4, 6, 20, 16, 9, 24, 16}, Cmd.Matrix("r5"))
        ' central differences of x^2 are exact: 2x
        Cmd.Run("r6=datadiff([1,4,9,16,25])") : NearAll({2, 4, 6, 8, 10}, Cmd.Matrix("r6"))
        Cmd.Run("r7=difffirstorder(""x^2"",3)") : Near(6, Cmd.Matrix("r7")(0, 0), 0.000001)
        ' PCA: the first component of points near the line y = 2x carries almost all the variance
        Cmd.Run("[r8,r9]=datapca([1,2;2,4;3,6.5;4,8])")
        NearAll({-3.4663326328201576, -1.2304377723797826, 1.4554184566989723, 3.2413519485009683}, GetCol(Cmd.Matrix("r8"), 0, True))
        NearAll({8.718014790401295, 0.011151876265370397}, Cmd.Matrix("r9"))
        Assert.Contains("Adj只接受方阵", Cmd.Run("adj([1,2,3])"))
    End Sub

    Private Shared Function GetCol(a As Double(,), j As Integer, fixSign As Boolean) As Double(,)
        Dim r(a.GetLength(0) - 1, 0) As Double
        Dim s As Double = If(fixSign AndAlso a(0, j) > 0, -1, 1)
        For i = 0 To a.GetLength(0) - 1 : r(i, 0) = s * a(i, j) : Next
        Return r
    End Function

    <Fact>
    Public Sub BigIntegersAndCombinatorics()
        Assert.Contains("= 120", Cmd.Run("bgcombination(10,3)"))
        Assert.Contains("= 2432902008176640000", Cmd.Run("bgfactorial(20)"))
        Assert.Contains("= 24", Cmd.Run("bgmod(2,10,1000)"))
        Assert.Contains("= 42", Cmd.Run("bgcatalannumber(5)"))
        Assert.Contains("= 15", Cmd.Run("bgstirling2(5,2)"))
        Assert.Contains("= 55", Cmd.Run("bgfibonaccinumber(10)"))
        Assert.Contains("= 1.4142135623", Cmd.Run("bgsqrt(2,10)"))
        Assert.Contains("参数必须满足0<=k<=n", Cmd.Run("bgcombination(3,10)"))
    End Sub

    <Fact>
    Public Sub ContinuedFractions()
        ' 3.245 = 649/200 = [3; 4, 12, 4]; 0.5 = [0; 2]; pi starts [3; 7, 15, 1, 292]
        Cmd.Run("c1=continuefraction(3.245)") : NearAll({3, 4, 12, 4}, Cmd.Matrix("c1"), 0)
        Cmd.Run("c2=continuefraction(0.5)") : NearAll({0, 2}, Cmd.Matrix("c2"), 0)
        Cmd.Run("c3=continuefraction(3.14159265358979,5)") : NearAll({3, 7, 15, 1, 292}, Cmd.Matrix("c3"), 0)
        Assert.Contains("第2变量范围有误", Cmd.Run("continuefraction(3.245,0)"))
    End Sub

    <Fact>
    Public Sub DataNoiseSimilaritySmoothingWavelets()
        Cmd.Run("dp=[1,2,3,4]") : Cmd.Run("dq=[2,4,6,9]")
        ' Pearson r of (1,2,3,4) and (2,4,6,9): sxy = 11.5, sxx = 5, syy = 26.75
        Cmd.Run("s1=datasimilarityr(dp,dq)") : Near(11.5 / Math.Sqrt(5 * 26.75), Cmd.Matrix("s1")(0, 0))
        Cmd.Run("du=[1,0]") : Cmd.Run("dv=[1,1]")
        Cmd.Run("s2=datasimilaritycos(du,dv)") : Near(1 / Math.Sqrt(2), Cmd.Matrix("s2")(0, 0))
        Cmd.Run("dr=[1,3,2,4]")
        ' ranks 1,2,3,4 against 1,3,2,4: 1 - 6*2/(4*15) = 0.8
        Cmd.Run("s3=datasimilarityspearman(dp,dr)") : Near(0.8, Cmd.Matrix("s3")(0, 0))
        ' no noise asked for: the data come back as they are
        Cmd.Run("s4=dataaddnoise(dp,0)") : NearAll({1, 2, 3, 4}, Cmd.Matrix("s4"))
        ' Whittaker with second differences: (I + D'D) z = y
        Cmd.Run("s5=datasmoothwhittaker1d([1,5,2,6,3],1)") : NearAll({1.875, 3.25, 3.75, 4.25, 3.875}, Cmd.Matrix("s5"))
        ' window 3, cut at the ends: the median of each window, two values at an end give their mean
        Cmd.Run("s8=data1dsmoothbywinmedian([1,9,2,8,3],3)") : NearAll({5, 2, 8, 3, 5.5}, Cmd.Matrix("s8"))
        ' Haar: level 1 [(1+3)/r2, (5+7)/r2, (1-3)/r2, (5-7)/r2], level 2 [8, -4, ...]
        Dim r2 = Math.Sqrt(2)
        Cmd.Run("s6=dwthaar([1,3,5,7])") : NearAll({4 / r2, 12 / r2, -2 / r2, -2 / r2}, Cmd.Matrix("s6"))
        Cmd.Run("s7=dwthaar([1,3,5,7],2)") : NearAll({8, -4, -2 / r2, -2 / r2}, Cmd.Matrix("s7"))
        Assert.Contains("第2个参数不能小于0", Cmd.Run("dataaddnoise(dp,-1)"))
    End Sub

    <Fact>
    Public Sub CallingFunctionsAndApiHelpers()
        Dim asm = GetType(Math).Assembly.Location
        Assert.Contains("= 5", Cmd.Run($"callfunction(""{asm}"",""System.Math"",""Max"",3,5)"))
        ' the program's own main window, found by its class name
        Cmd.Run("hw=apifindwindow(""FormNumber"","""")")
        Assert.Equal(CDbl(Cmd.Main().Handle.ToInt64), Cmd.Matrix("hw")(0, 0))
        Assert.Contains("找不到函数Nosuch", Cmd.Run($"callfunction(""{asm}"",""System.Math"",""Nosuch"",3,5)"))
    End Sub

    <Fact>
    Public Sub DrawingOnABitmap()
        Cmd.Run("bm=drawcreatebit(40,20,""White"")")
        Dim f = Cmd.Main()
        Dim bmp As Bitmap = f.ObjVar_(f.GetObjIndex("bm")).Value
        Assert.Equal(40, bmp.Width) : Assert.Equal(20, bmp.Height)
        Assert.Equal(Color.White.ToArgb, bmp.GetPixel(5, 5).ToArgb)
        Cmd.Run("drawstring(bm,""HH"",0,0,14,""Black"")")
        Dim dark = Enumerable.Range(0, 40).Sum(Function(x) Enumerable.Range(0, 20).Count(Function(y) bmp.GetPixel(x, y).R < 128))
        Assert.True(dark > 0, "no text drawn")
        Assert.Contains("Pen", Cmd.Run("pn=drawcreatepen(""Blue"",2)"))
        Assert.Contains("画笔宽度必须大于0", Cmd.Run("drawcreatepen(""Blue"",-2)"))
    End Sub

    <Fact>
    Public Sub DirectoryAndFileSearch()
        Dim d = TempDir()
        Try
            File.WriteAllText(Path.Combine(d, "a.txt"), "hello" & vbLf & "world" & vbLf)
            File.WriteAllText(Path.Combine(d, "b.txt"), "abc")
            File.WriteAllText(Path.Combine(d, "c.dat"), "world")
            Dim r = Cmd.Run($"directorysearch(""{d}"",""*.txt"")")
            Assert.Contains("a.txt", r) : Assert.Contains("b.txt", r) : Assert.DoesNotContain("c.dat", r)
            r = Cmd.Run($"directorysearchtext(""{d}"",""world"")")
            Assert.Contains("a.txt", r) : Assert.Contains("c.dat", r) : Assert.DoesNotContain("b.txt", r)
            Assert.Contains("目录不存在", Cmd.Run($"directorysearch(""{d}/none"")"))
        Finally
            Directory.Delete(d, True)
        End Try
    End Sub

    <Fact>
    Public Sub TimeCommands()
        Assert.Contains("= 2020-01-02 03:04:05", Cmd.Run("gettimestr(""yyyy-MM-dd HH:mm:ss"",5,4,3,2,1,2020)"))
        ' one month after 2020-01-31 is the last day of February of a leap year
        Cmd.Run("t1=gettimeformatv(""2020-01-31"",0,1)") : NearAll({2020, 2, 29, 0, 0, 0}, Cmd.Matrix("t1"), 0)
        Cmd.Run("t2=gettimeformati(""1970-01-02"")") : Near(86400, Cmd.Matrix("t2")(0, 0), 0)
        Dim d = TempDir()
        Try
            Dim fl = Path.Combine(d, "t.txt")
            File.WriteAllText(fl, "x")
            Cmd.Run($"filesettime(""{fl}"",""2001-02-03 04:05:06"",2)")
            Assert.Equal(New Date(2001, 2, 3, 4, 5, 6), File.GetLastWriteTime(fl))
            Assert.Contains("= 2001-02-03 04:05:06", Cmd.Run($"filegettime(""{fl}"",2)"))
        Finally
            Directory.Delete(d, True)
        End Try
        Assert.Contains("时间有误", Cmd.Run("gettimestr(""yyyy"",5,4,3,31,2,2020)"))
    End Sub

    <Fact>
    Public Sub ExcelFileCommands()
        Dim d = TempDir()
        Try
            Dim fl = Path.Combine(d, "m.xls")
            Cmd.Run($"xl=excelcreate(""{fl}"")")
            Cmd.Run("xm=[1.5,2;3,4]")
            Cmd.Run("excelwritematrix(xl,xm,2,3)")
            Assert.Contains("第1个参数必须为Excel对象", Cmd.Run("excelwritematrix(xm,xm)"))
            Cmd.Run("excelclose(xl)")
            ' BIFF records: a number cell is type 0x0203, length 14, row, column, format, double
            Dim b = File.ReadAllBytes(fl)
            Dim cells As New List(Of String)
            Dim p = 12
            While p + 4 <= b.Length
                Dim tp = BitConverter.ToUInt16(b, p), ln = BitConverter.ToUInt16(b, p + 2)
                If tp = &H203 Then cells.Add($"{BitConverter.ToUInt16(b, p + 4)},{BitConverter.ToUInt16(b, p + 6)}={BitConverter.ToDouble(b, p + 10)}")
                p += 4 + ln
            End While
            Assert.Equal({"1,2=1.5", "1,3=2", "2,2=3", "2,3=4"}, cells.ToArray)
            Assert.Equal(&HA, BitConverter.ToUInt16(b, b.Length - 4))
        Finally
            Directory.Delete(d, True)
        End Try
    End Sub

    <Fact>
    Public Sub DownloadInformation()
        ' A local server that answers every request with the same small file.
        Dim srv As New TcpListener(IPAddress.Loopback, 0)
        srv.Start()
        Dim port = CType(srv.LocalEndpoint, IPEndPoint).Port
        Dim body = Text.Encoding.ASCII.GetBytes("downloaded")
        Dim serve As New Threading.Thread(
            Sub()
                Try
                    While True
                        Using c = srv.AcceptTcpClient, s = c.GetStream
                            Dim buf(4095) As Byte
                            s.ReadTimeout = 3000
                            s.Read(buf, 0, buf.Length)
                            If Text.Encoding.ASCII.GetString(buf).Contains("/slow") Then Threading.Thread.Sleep(500)
                            Dim head = Text.Encoding.ASCII.GetBytes($"HTTP/1.0 200 OK{vbCrLf}Content-Length: {body.Length}{vbCrLf}Connection: close{vbCrLf}{vbCrLf}")
                            s.Write(head, 0, head.Length) : s.Write(body, 0, body.Length)
                        End Using
                    End While
                Catch ex As Exception
                End Try
            End Sub) With {.IsBackground = True}
        serve.Start()
        Dim d = TempDir()
        Try
            Cmd.Run($"dl=downloadfile(""http://127.0.0.1:{port}/x.txt"",""{d}"",1,""0"")")
            Dim target = Path.Combine(d, "x.txt")
            Dim sw = Diagnostics.Stopwatch.StartNew
            Dim info As Double(,) = Nothing
            Do
                Application.DoEvents() : Threading.Thread.Sleep(50)
                Cmd.Run("di=downloadinfo(dl)")
                info = Cmd.Matrix("di")
            Loop Until info(0, 1) + info(0, 2) >= 1 OrElse sw.ElapsedMilliseconds > 30000
            ' [queued, succeeded, failed]
            NearAll({1, 1, 0}, info, 0)
            Assert.Equal("downloaded", File.ReadAllText(target))
            ' the text of a page, from the same server
            Assert.Contains("wt = downloaded", Cmd.Run($"wt=gettextfromurl(""http://127.0.0.1:{port}/p.txt"")"))
            Assert.Contains("第1个参数必须为下载对象", Cmd.Run("downloadinfo(di)"))
            ' Paused in its first file and continued, a batch still fetches all its files.
            Cmd.Run($"su=symvectorcreate(""http://127.0.0.1:{port}/slow1.txt"",""http://127.0.0.1:{port}/slow2.txt"",""http://127.0.0.1:{port}/slow3.txt"")")
            Cmd.Run($"ds=downloadfile(su,""{d}"",1,""0"")")
            Cmd.Run("downloadpause(ds)")
            Cmd.Run("downloadcontinue(ds)")
            sw.Restart()
            Do
                Application.DoEvents() : Threading.Thread.Sleep(50)
                Cmd.Run("di=downloadinfo(ds)")
                info = Cmd.Matrix("di")
            Loop Until info(0, 1) + info(0, 2) >= 3 OrElse sw.ElapsedMilliseconds > 15000
            NearAll({3, 3, 0}, info, 0)
        Finally
            srv.Stop()
            Directory.Delete(d, True)
        End Try
    End Sub

    <Fact>
    Public Sub EllipticFunctionsOfTwoArguments()
        ' modulus 0: sn = sin, cn = cos; modulus 1: sn = tanh, dn = sech; R_C(1, 2) = pi/4
        Cmd.Run("ju=[0.1,0.5,1]")
        Cmd.Run("j1=jacobiansn(ju,0)") : NearAll({Math.Sin(0.1), Math.Sin(0.5), Math.Sin(1)}, Cmd.Matrix("j1"))
        Cmd.Run("j2=jacobiancn(ju,0)") : NearAll({Math.Cos(0.1), Math.Cos(0.5), Math.Cos(1)}, Cmd.Matrix("j2"))
        Cmd.Run("j3=jacobiansn(0.5,1)") : Near(Math.Tanh(0.5), Cmd.Matrix("j3")(0, 0))
        Cmd.Run("j4=jacobiandn(0.5,1)") : Near(1 / Math.Cosh(0.5), Cmd.Matrix("j4")(0, 0))
        Cmd.Run("j5=ellipticrc(1,2)") : Near(Math.PI / 4, Cmd.Matrix("j5")(0, 0))
        Assert.Contains("JacobianSn只接受2个参数", Cmd.Run("jacobiansn(0.5)"))
    End Sub

    <Fact>
    Public Sub DynamicWaveLeavesItsModelVariable()
        ' the run rounds and swaps the model's values for itself; the variable keeps what was typed
        Cmd.Run("wm2=[10,0,20.4,50,-2]") : Cmd.Run("wt2=[0,1,2]")
        Cmd.Run("dw2=dynamicwave1d(4,wt2,wm2,""x"",2,0,0,4,0,3)")
        NearAll({10, 0, 20.4, 50, -2}, Cmd.Matrix("wm2"))
    End Sub

    ' ---- commands f to l ----

    <Fact>
    Public Sub FileCommands()
        Dim d = TempDir()
        Try
            Dim a = Path.Combine(d, "a.txt"), b = Path.Combine(d, "b.txt"), w = Path.Combine(d, "w.txt")
            File.WriteAllText(a, "x1" & vbLf & "x2" & vbLf)
            File.WriteAllText(b, "y1" & vbLf & "y2" & vbLf)
            Cmd.Run($"e1=fileisexit(""{a}"")") : Near(1, Cmd.Matrix("e1")(0, 0), 0)
            Cmd.Run($"e2=fileisexit(""{d}/none.txt"")") : Near(0, Cmd.Matrix("e2")(0, 0), 0)
            Dim r = Cmd.Run($"fr=fileread(""{a}"")")
            Assert.Contains("x1", r) : Assert.Contains("x2", r)
            Cmd.Run("fw=[1,2.5;3,4]")
            Cmd.Run($"filewrite(fw,""{w}"")")
            Cmd.Run($"fd=filedata(""{w}"")") : NearAll({1, 3, 2.5, 4}, Transposed(Cmd.Matrix("fd")), 0)
            Cmd.Run($"filetxtmerge(""{a};{b}"",""{d}/m.txt"")")
            Assert.Equal({"x1", "x2", "y1", "y2"}, File.ReadAllLines(Path.Combine(d, "m.txt")))
            Cmd.Run($"fileinterlace(""{a};{b}"",""{d}/i.txt"")")
            Assert.Equal({"x1", "y1", "x2", "y2"}, File.ReadAllLines(Path.Combine(d, "i.txt")))
            ' two sources whose paths differ only by a space are two files
            Dim a2 = Path.Combine(d, "a .txt")
            File.WriteAllText(a2, "z")
            Cmd.Run($"filemergebybinary(""{a}"",""{a2}"",""{d}/fm.txt"")")
            Assert.Equal("x1" & vbLf & "x2" & vbLf & "z", File.ReadAllText(Path.Combine(d, "fm.txt")))
            Assert.Contains("文件不存在", Cmd.Run($"fileread(""{d}/none.txt"")"))
        Finally
            Directory.Delete(d, True)
        End Try
    End Sub

    Private Shared Function Transposed(a As Double(,)) As Double(,)
        Dim r(a.GetLength(1) - 1, a.GetLength(0) - 1) As Double
        For i = 0 To a.GetLength(0) - 1
            For j = 0 To a.GetLength(1) - 1 : r(j, i) = a(i, j) : Next
        Next
        Return r
    End Function

    <Fact>
    Public Sub Fractions()
        Cmd.Run("fa1=fractioncreate(1,3)") : Cmd.Run("fa2=fractioncreate(""1/6"")")
        Assert.Contains("= 1 / 2", Cmd.Run("fractionadd(fa1,fa2)"))
        Assert.Contains("= 2", Cmd.Run("fractiondiv(fa1,fa2)"))
        Assert.Contains("= 1 / 27", Cmd.Run("fractionpow(fa1,3)"))
        Assert.Contains("= 0.33333333333333333333", Cmd.Run("fractiontofloat(fa1,20)"))
        Cmd.Run("fc=fractioncompare(fa1,fa2)") : Near(1, Cmd.Matrix("fc")(0, 0), 0)
        Assert.Contains("第2个参数有误", Cmd.Run("fractioncreate(1,0)"))
    End Sub

    <Fact>
    Public Sub FourierSeriesAndFitting()
        ' x on [0, 2pi] = pi - 2 sin x - sin 2x - ...
        Cmd.Run("fo=fourapp(""x"",2)")
        NearAll({Math.PI, 0, 0, -2, 0, -1}, Cmd.Matrix("fo"), 0.00000001)
        ' 7 equally spaced points over one period: the least-squares fit is the discrete transform
        Dim ys = {3.0, 4, 2, 1, 5, 2, 3}
        Cmd.Run("fx=[0,1,2,3,4,5,6]") : Cmd.Run("fy=[3,4,2,1,5,2,3]")
        Cmd.Run("ff=fourierfit(fx,fy,7,2)")
        Dim c = Cmd.Matrix("ff")
        For k = 0 To 2
            Dim a = Enumerable.Range(0, 7).Sum(Function(i) ys(i) * Math.Cos(2 * Math.PI * k * i / 7)) * If(k = 0, 1, 2) / 7
            Dim b = Enumerable.Range(0, 7).Sum(Function(i) ys(i) * Math.Sin(2 * Math.PI * k * i / 7)) * 2 / 7
            Near(a, c(k, 0)) : Near(b, c(k, 1))
        Next
        ' unknown period: y = 1 + 2 sin(2 pi x / 5), searched in [4, 6]
        Cmd.Run("gx=linespace(0,9,19)")
        Cmd.Run("gy=1+2*sin(2*pi*gx/5)")
        Cmd.Run("[gc,gt]=fourierfitga(gx,gy,1,4,6,7,30,200,1e-20)")
        Near(5, Cmd.Matrix("gt")(0, 0), 0.000001)
        Near(1, Cmd.Matrix("gc")(0, 0), 0.000001) : Near(2, Cmd.Matrix("gc")(1, 1), 0.000001)
        Assert.Contains("第3个参数必须大于0", Cmd.Run("fourierfit(fx,fy,0,2)"))
    End Sub

    <Fact>
    Public Sub FractalIFS()
        ' Sierpinski maps: each point is half the one before plus (0,0), (0.5,0) or (0.25,0.5)
        Cmd.Run("ifm=[0.5,0,0,0.5,0,0,1;0.5,0,0,0.5,0.5,0,1;0.5,0,0,0.5,0.25,0.5,1]")
        Cmd.Run("[ix,iy]=fractalifs(ifm,200,0,0)")
        Dim x = Cmd.Matrix("ix"), y = Cmd.Matrix("iy")
        Assert.Equal(200, x.Length)
        Dim used As New HashSet(Of String)
        For i = 1 To 199
            Dim ox = x(i, 0) - x(i - 1, 0) / 2, oy = y(i, 0) - y(i - 1, 0) / 2
            Dim key = $"{Math.Round(ox, 9)},{Math.Round(oy, 9)}"
            Assert.Contains(key, {"0,0", "0.5,0", "0.25,0.5"})
            used.Add(key)
        Next
        Assert.Equal(3, used.Count)
        Assert.Contains("列数为7或者13", Cmd.Run("fractalifs([1,2,3],5)"))
    End Sub

    <Fact>
    Public Sub FuzzySets()
        Cmd.Run("za=[0.2,0.8;0.5,0.3]") : Cmd.Run("zb=[0.6,0.4;0.1,0.9]")
        Cmd.Run("z1=fzunion(za,zb)") : NearAll({0.6, 0.8, 0.5, 0.9}, Cmd.Matrix("z1"))
        Cmd.Run("z2=fzinter(za,zb)") : NearAll({0.2, 0.4, 0.1, 0.3}, Cmd.Matrix("z2"))
        ' max-min composition
        Cmd.Run("z3=fzmul(za,zb)") : NearAll({0.2, 0.8, 0.5, 0.4}, Cmd.Matrix("z3"))
        Cmd.Run("z4=fzpro(za)") : NearAll({0.8, 0.2, 0.5, 0.7}, Cmd.Matrix("z4"))
        ' linear fuzziness 2/n sum |a - nearest crisp| = 2/4 * (0.2 + 0.5 + 0.2 + 0.3)
        Cmd.Run("z5=fzamb(za)") : Near(0.6, Cmd.Matrix("z5")(0, 0))
        Cmd.Run("z6=fzcut([0.2,0.5,0.9],0.5)") : NearAll({0, 1, 1}, Cmd.Matrix("z6"), 0)
        Assert.Contains("第2个参数必须在[0,1]之间", Cmd.Run("fzcut([0.2,0.5,0.9],2)"))
    End Sub

    <Fact>
    Public Sub GreyForecast()
        ' GM(1,1) worked out by least squares on x(k) = -a z(k) + b: a = -0.048486..., b = 3.029426...
        Cmd.Run("gf=forecastgray([2.87,3.28,3.34,3.62,3.75])")
        NearAll({2.87, 3.246654692815764, 3.4079513731805045, 3.5772614154695224, 3.7549829305998212, 3.941533807991323}, Cmd.Matrix("gf"))
        Assert.Contains("数据至少需要4个点", Cmd.Run("forecastgray([1,2])"))
    End Sub

    <Fact>
    Public Sub FileHashes()
        Dim d = TempDir()
        Try
            Dim a = Path.Combine(d, "a.txt")
            File.WriteAllText(a, "hello" & vbLf & "world" & vbLf)
            ' md5sum / sha256sum of the same 12 bytes
            Assert.Contains("= 0f723ae7f9bf07744445e93ac5595156", Cmd.Run($"filehash(""{a}"")"))
            Assert.Contains("= 4a1e67f2fe1d1cc7b31d0ca2ec441da4778203a036a77da10344c85e24ff0f92", Cmd.Run($"filehash(""{a}"",3)"))
            Assert.Contains("第2变量范围有误", Cmd.Run($"filehash(""{a}"",9)"))
        Finally
            Directory.Delete(d, True)
        End Try
    End Sub

    <Fact>
    Public Sub GaussianFit()
        Cmd.Run("gsx=[-2,-1,0,1,2]")
        Cmd.Run("gsy=exp(-gsx.^2/2)")
        Cmd.Run("g1=gaussfit(gsx,gsy)") : NearAll({1, 0, 1}, Cmd.Matrix("g1"), 0.0000001)
        ' a = 3, b = 1, c = 0.5
        Cmd.Run("gsz=3*exp(-(gsx-1).^2/0.5)")
        Cmd.Run("g2=gaussfit(gsx,gsz)") : NearAll({3, 1, 0.5}, Cmd.Matrix("g2"), 0.0000001)
        Assert.Contains("第1,2个参数维度不一致", Cmd.Run("gaussfit(gsx,[1,2,3])"))
    End Sub

    <Fact>
    Public Sub Geometry()
        ' the x axis and the line through (0,1,1) along y: skew, one apart in z
        Cmd.Run("l1=[0,0,0;1,0,0]") : Cmd.Run("l2=[0,1,1;0,2,1]")
        Cmd.Run("gd=geolinedistance(l1,l2)") : Near(1, Cmd.Matrix("gd")(0, 0))
        ' parallel plane lines y = 0 and y = 3
        Cmd.Run("l3=[0,0;1,0]") : Cmd.Run("l4=[0,3;2,3]")
        Cmd.Run("gd2=geolinedistance(l3,l4)") : Near(3, Cmd.Matrix("gd2")(0, 0))
        Cmd.Run("sp=[0,0;1,0;0,1;5,5]") : Cmd.Run("qp=[0.9,0.1;4,4]")
        Cmd.Run("[gi,gn]=geonearestpointtosurf(sp,qp)")
        NearAll({2, 4}, Cmd.Matrix("gi"), 0) : NearAll({Math.Sqrt(0.02), Math.Sqrt(2)}, Cmd.Matrix("gn"))
        Cmd.Run("[px,py]=getregularpolygonxy(4,2,1,1)")
        NearAll({3, 1, -1, 1}, Cmd.Matrix("px"), 0.000000000001) : NearAll({1, 3, 1, -1}, Cmd.Matrix("py"), 0.000000000001)
        Assert.Contains("第2个参数必须为2x2或2x3的矩阵", Cmd.Run("geolinedistance(l1,[1,2,3])"))
        ' the x axis and the line through (3,0,2) along (1,1,0): skew, two apart in z; y = 1 in
        ' the plane z = 0 is parallel to the x axis and never meets it
        Cmd.Run("ga=[2,0,0]") : Cmd.Run("gb=[0,0,0]") : Cmd.Run("gc=[4,1,2]") : Cmd.Run("ge=[3,0,2]")
        Cmd.Run("gs=geolinespace(ga,gb,gc,ge)") : Near(2, Cmd.Matrix("gs")(0, 0))
        ' the x axis and the line through (0,1,1) along y, at right angles
        Cmd.Run("gp=geolinespace(ga,gb,[0,2,1],[0,1,1])") : Near(1, Cmd.Matrix("gp")(0, 0))
        Cmd.Run("gf=[1,1,0]") : Cmd.Run("gh=[0,1,0]")
        Assert.Contains("2直线没有交点", Cmd.Run("geolineinter(ga,gb,gf,gh)"))
    End Sub

    <Fact>
    Public Sub DataByRowOrColumn()
        Cmd.Run("gb=[1,2,3;4,5,6;7,8,9]")
        Cmd.Run("b1=getdatabycol(gb,2)") : NearAll({2, 5, 8}, Cmd.Matrix("b1"), 0)
        Cmd.Run("b2=getdatabyrow(gb,3)") : NearAll({7, 8, 9}, Cmd.Matrix("b2"), 0)
        Cmd.Run("b3=getvalue(gb,2,3)") : Near(6, Cmd.Matrix("b3")(0, 0), 0)
        Cmd.Run("b4=getmaxindexinrow([1,5,2;7,0,3])") : NearAll({2, 1}, Cmd.Matrix("b4"), 0)
        ' runs of rows where column 1 holds a number
        Cmd.Run("gn=[1,10;2,20;nan,0;4,40]")
        Cmd.Run("[b5,b6,b7]=getdataincol(gn,1,2)")
        NearAll({1, 2, 4, 4}, Cmd.Matrix("b5"), 0) : NearAll({1, 10, 2, 20}, Cmd.Matrix("b6"), 0) : NearAll({4, 40}, Cmd.Matrix("b7"), 0)
        Assert.Contains("第2变量范围有误", Cmd.Run("getdatabyrow(gb,4)"))
    End Sub

    <Fact>
    Public Sub SpecialMatrices()
        ' J K with J = [0 -1; 1 0]
        Cmd.Run("h1=hamilton([2,1;1,2])") : NearAll({-1, -2, 2, 1}, Cmd.Matrix("h1"), 0)
        Cmd.Run("h2=hankel([1,2,3])") : NearAll({1, 2, 3, 2, 3, 0, 3, 0, 0}, Cmd.Matrix("h2"), 0)
        ' Householder reduction of a symmetric matrix: tridiagonal, same trace and determinant
        Cmd.Run("h3=hess([4,1,2;1,3,0;2,0,5])")
        Dim h = Cmd.Matrix("h3")
        Near(0, h(2, 0), 0.000000000001) : Near(0, h(0, 2), 0.000000000001)
        Near(12, h(0, 0) + h(1, 1) + h(2, 2))
        Near(4 * 15 - 1 * 5 + 2 * (0 - 6), h(0, 0) * (h(1, 1) * h(2, 2) - h(1, 2) * h(2, 1)) - h(0, 1) * (h(1, 0) * h(2, 2) - h(1, 2) * h(2, 0)))
        Cmd.Run("h4=hilbert(3)") : NearAll({1, 1 / 2, 1 / 3, 1 / 2, 1 / 3, 1 / 4, 1 / 3, 1 / 4, 1 / 5}, Transposed(Cmd.Matrix("h4")))
        Assert.Contains("Hamilton只接受偶数阶方阵", Cmd.Run("hamilton([1,2,3;4,5,6;7,8,9])"))
    End Sub

    <Fact>
    Public Sub LdltDecomposition()
        Cmd.Run("[ll,ld]=ldlt([4,2,2;2,5,3;2,3,6])")
        ' L = [1 0 0; .5 1 0; .5 .5 1], D = diag(4, 4, 4)
        NearAll({1, 0.5, 0.5, 0, 1, 0.5, 0, 0, 1}, Transposed(Cmd.Matrix("ll")))
        NearAll({4, 0, 0, 0, 4, 0, 0, 0, 4}, Cmd.Matrix("ld"))
        Assert.Contains("LDLT只接受对称矩阵", Cmd.Run("ldlt([1,2;3,4])"))
    End Sub

    <Fact>
    Public Sub LinearRegression()
        Cmd.Run("rx=[1,2,3,4]") : Cmd.Run("ry=[3,5,7,10]")
        ' b = sxy/sxx = 11.5/5, a = 6.25 - 2.3*2.5, r^2 = sxy^2/(sxx syy) = 132.25/(5*26.75)
        Cmd.Run("[rc,rr]=linereg(rx,ry)")
        NearAll({0.5, 2.3}, Cmd.Matrix("rc")) : Near(132.25 / (5 * 26.75), Cmd.Matrix("rr")(0, 0))
        Assert.Contains("第1,2个参数维度不一致", Cmd.Run("linereg(rx,[1,2])"))
    End Sub

    <Fact>
    Public Sub LineProg01Backpack()
        ' (price, volume) (9,6) (5,3) (4,2) (1,4), room 5: the second and third fit, worth 9
        Cmd.Run("[kv,kx]=lineprog01backpack([9,5,4,1],[6,3,2,4],5)")
        Near(9, Cmd.Matrix("kv")(0, 0)) : NearAll({0, 1, 1, 0}, Cmd.Matrix("kx"))
        ' (20,20) (13,14) (18,20) (26,30), room 45: the second and fourth fit, worth 39
        Cmd.Run("[kw,ky]=lineprog01backpack([20,13,18,26],[20,14,20,30],45)")
        Near(39, Cmd.Matrix("kw")(0, 0)) : NearAll({0, 1, 0, 1}, Cmd.Matrix("ky"))
    End Sub

    <Fact>
    Public Sub LendingLoan()
        ' equal instalments: P r (1+r)^n / ((1+r)^n - 1)
        Dim pay = 10000 * 0.01 * 1.01 ^ 12 / (1.01 ^ 12 - 1)
        Cmd.Run("[lp,li]=lendingmoney1(10000,0.01,12)")
        NearAll(Enumerable.Repeat(pay, 12).ToArray, Cmd.Matrix("lp")) : Near(12 * pay - 10000, Cmd.Matrix("li")(0, 0))
        ' equal principal: 400 a month plus interest on what is left
        Cmd.Run("[lq,lj]=lendingmoney2(1200,0.01,3)")
        NearAll({412, 408, 404}, Cmd.Matrix("lq")) : Near(24, Cmd.Matrix("lj")(0, 0))
        Assert.Contains("本金必须大于0", Cmd.Run("lendingmoney1(-5,0.01,12)"))
    End Sub

    <Fact>
    Public Sub KakuroPuzzle()
        ' clues: down*100 + right; rows sum 3 and 7, columns 4 and 6 -> 1 2 / 3 4
        Cmd.Run("kk=kakuro([-1,400,600;3,0,0;7,0,0])")
        NearAll({0, 0, 0, 0, 1, 2, 0, 3, 4}, Cmd.Matrix("kk"), 0)
        Assert.Contains("该Kakuro无解", Cmd.Run("kakuro([-1,300,400;3,0,0;7,0,0])"))
    End Sub

    ' ---- special functions and matrix functions of the MathLib stand-in ----

    <Fact>
    Public Sub BarnesGOfRealArguments()
        Cmd.Run("zg1=barnesg(4.5)") : Near(4.18625325896958, Cmd.Matrix("zg1")(0, 0))
        Cmd.Run("zg2=lnbarnesg(3.5)") : Near(0.230832521272679, Cmd.Matrix("zg2")(0, 0))
        Assert.Contains("BarnesG只接受1个参数", Cmd.Run("barnesg(4.5,1)"))
    End Sub

    <Fact>
    Public Sub HartleyTransformOfTheWholeVector()
        Cmd.Run("zh=dht([1,2,3,4])") : NearAll({10, -4, -2, 0}, Cmd.Matrix("zh"))
    End Sub

    <Fact>
    Public Sub ScorerFunctionsAndParabolicCylinderV()
        Cmd.Run("zs1=airygi(-2.5)") : Near(-0.550265343738617, Cmd.Matrix("zs1")(0, 0))
        Cmd.Run("zs2=airyhidiff(-3)") : Near(0.0295867742675062, Cmd.Matrix("zs2")(0, 0))
        Cmd.Run("zs3=paraboliccylinderv(0.3,-1.2)") : Near(0.991811330990378, Cmd.Matrix("zs3")(0, 0))
        Assert.Contains("AiryGi函数只接受1个参数", Cmd.Run("airygi(1,2)"))
    End Sub

    <Fact>
    Public Sub ParabolicCylinderVAtWholeAAndAtGammaPoles()
        Cmd.Run("zs4=paraboliccylinderv(6,-7)") : Near(9.13313122793924E-10, Cmd.Matrix("zs4")(0, 0))
        Cmd.Run("zs5=paraboliccylinderv(-2.5,1)") : Near(-0.512252027826807, Cmd.Matrix("zs5")(0, 0))
    End Sub

    <Fact>
    Public Sub VoigtFunctionsIntegrateOverTheWholeLine()
        ' Re and Im of the Faddeeva function w(1 + 0.5i)
        Cmd.Run("zv1=voigtfunk(1,0.5)") : Near(0.354900332867578, Cmd.Matrix("zv1")(0, 0))
        Cmd.Run("zv2=voigtfunl(1,0.5)") : Near(0.342871719131101, Cmd.Matrix("zv2")(0, 0))
    End Sub

    <Fact>
    Public Sub MatrixFunctionsOfMatricesNotDiagonalisable()
        Cmd.Run("zm1=powm([1,1;0,1],5)") : NearAll({1, 5, 0, 1}, Cmd.Matrix("zm1"))
        Cmd.Run("zm2=sqrtm([1,1;0,1])") : NearAll({1, 0.5, 0, 1}, Cmd.Matrix("zm2"))
        Cmd.Run("zm3=sinm([0,1;0,0])") : NearAll({0, 1, 0, 0}, Cmd.Matrix("zm3"))
        ' no square root of a nilpotent Jordan block, no inverse of a singular matrix
        Assert.Contains("矩阵函数计算失败", Cmd.Run("sqrtm([0,1;0,0])"))
        Assert.Contains("矩阵函数计算失败", Cmd.Run("powm([1,1;1,1],-1)"))
    End Sub

    <Fact>
    Public Sub LogmOfASingularMatrixFails()
        Assert.Contains("矩阵函数计算失败", Cmd.Run("logm([3,-4,4;1,-1,2;-1,2,0])"))
        Assert.Contains("矩阵函数计算失败", Cmd.Run("logm([1,0;0,0])"))
    End Sub

    <Fact>
    Public Sub SpecialFunctionsBeyondGslsDomains()
        Cmd.Run("zz1=hurwitzzeta(0.5,2)") : Near(-2.46035450880959, Cmd.Matrix("zz1")(0, 0))
        Cmd.Run("zz2=elliptick(-1)") : Near(1.31102877714606, Cmd.Matrix("zz2")(0, 0))
        Cmd.Run("zz3=besselj(0,0)") : Near(1, Cmd.Matrix("zz3")(0, 0))
    End Sub
End Class
