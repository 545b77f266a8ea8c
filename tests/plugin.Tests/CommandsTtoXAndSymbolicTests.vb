Imports System.IO
Imports System.Net
Imports System.Threading

''' <summary>
''' The commands starting with t, v, w and x and their helpers (text, variables, wavelets, web,
''' windows, XML, timers, forecasts, tests and intervals, SO3/SE3, compression, big numbers), and
''' the symbolic and other m commands, typed at the command line. Expected values are worked out
''' by hand from the inputs.
''' </summary>
Public Class CommandsTtoXAndSymbolicTests
    Private Shared Function Temp(name As String) As String
        Return Path.Combine(Path.GetTempPath(), "cmdE_" & name)
    End Function

    <Fact>
    Public Sub TextFilesWrittenReadSplitAndTurnedToNumbers()
        Dim f = Temp("text.txt")
        Cmd.Run("s=""1+2;3*4;qq""")
        Assert.Contains("已写入", Cmd.Run("txtwrite(s,""" & f & """)"))
        Assert.Equal("1+2;3*4;qq", File.ReadAllText(f).TrimStart(ChrW(&HFEFF)))
        Assert.Contains("= 1+2;3*4;qq", Cmd.Run("txtread(""" & f & """)"))
        Dim v = Cmd.Run("v=txtread(""" & f & ""","";"")")
        Assert.Contains("3*4", v)
        Dim r = Cmd.Run("tonumberrun(v,-1)")
        Assert.Contains("3.00000000000000", r) : Assert.Contains("12.0000000000000", r) : Assert.Contains("-1.00000000000000", r)
        File.WriteAllText(f, "a" & vbCrLf & "b" & vbCrLf)
        Assert.Contains("[ 1.00000000000000 ]", Cmd.Run("txtwintolinux(""" & f & """)"))
        Assert.Equal("a" & vbLf & "b" & vbLf, File.ReadAllText(f))
        File.Delete(f)
        Assert.Contains("文件不存在", Cmd.Run("txtread(""" & Temp("none.txt") & """)"))
    End Sub

    <Fact>
    Public Sub VariablesTestedForBeingThereAndEqual()
        Cmd.Run("va=[1,2,3]") : Cmd.Run("vb=[1,2,3]") : Cmd.Run("vc=[1,2,4]")
        Dim r = Cmd.Run("variableisexist(va,vnone)")
        Assert.Contains("[ 1.00000000000000" & vbLf & "  0.00000000000000 ]", r.Replace(vbCr, ""))
        Assert.Contains("[ 1.00000000000000 ]", Cmd.Run("variableisequ(va,vb)"))
        Assert.Contains("[ 0.00000000000000 ]", Cmd.Run("variableisequ(va,vc)"))
        Assert.Contains("变量vnone不存在", Cmd.Run("variableisequ(va,vnone)"))
    End Sub

    <Fact>
    Public Sub WaveletDecomposesRebuildsAndRemovesSmallDetail()
        ' Haar (db1): a pair (a, b) gives (a + b)/√2 and (a - b)/√2.
        Cmd.Run("wd=[1,2,3,4,5,6,7,8]")
        Cmd.Run("ww=wavelet1d_create(wd,""db1"")")
        Cmd.Run("wavelet1d_decomposition(ww,2)")
        Assert.Contains("2.12132034355", Cmd.Run("wavelet1d_getlowdata(ww,1)"))
        Dim low2 = Cmd.Run("wavelet1d_getlowdata(ww,2)")
        Assert.Contains("5.000000000000", low2) : Assert.Contains("13.000000000000", low2)
        Assert.Contains("8.000000000000", Cmd.Run("wavelet1d_rebuild(ww)"))
        ' Layer 1's own low band written back rebuilds the same signal.
        Cmd.Run("wl=wavelet1d_getlowdata(ww,1)")
        Cmd.Run("wavelet1d_setlowdata(ww,wl,1)")
        Cmd.Run("wavelet1d_rebuild(ww)")
        Assert.Equal({1.0, 2, 3, 4, 5, 6, 7, 8}, Cmd.Matrix("ans").Cast(Of Double).Select(Function(v) Math.Round(v, 9)))
        ' Detail below the threshold 0.2 is cut: each pair becomes its mean.
        Cmd.Run("wn=wavelet1d_create([4,4.1,3.9,4,8,8.2,7.9,8],""db1"")")
        Cmd.Run("wavelet1d_decomposition(wn,1)")
        Cmd.Run("wavelet1d_sethighnoiseth(wn,0.2)")
        Cmd.Run("wavelet1d_highnoisereduce(wn)")
        Dim r = Cmd.Run("wavelet1d_rebuild(wn)")
        Assert.Contains("4.0500000000", r) : Assert.Contains("3.9500000000", r) : Assert.Contains("8.1000000000", r)
        Assert.DoesNotContain("4.1000000000", r)
        Assert.Contains("第2个参数有误", Cmd.Run("wavelet1d_create(wd,""nofilter"")"))
        ' 5 values against a low filter 1, 10, 100, 1000: the kept tail outputs are
        ' 3·1000 + 4·100 + 5·10 and 5·1000.
        Cmd.Run("wf=[1,1,0,0;10,1,0,0;100,1,0,0;1000,1,0,0]")
        Cmd.Run("wv=wavelet1d_create([1,2,3,4,5],wf)")
        Cmd.Run("wavelet1d_decomposition(wv,1)")
        Dim low1 = Cmd.Run("wavelet1d_getlowdata(wv,1)")
        Assert.Contains("3450.00000000000", low1) : Assert.Contains("5000.00000000000", low1)
    End Sub

    <Fact>
    Public Sub WebRequestsReachALocalServer()
        Dim port As Integer
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start() : port = CType(probe.LocalEndpoint, IPEndPoint).Port : probe.Stop()
        Dim server As New HttpListener
        server.Prefixes.Add("http://127.0.0.1:" & port & "/")
        server.Start()
        Dim serve As New Thread(
            Sub()
                Try
                    While server.IsListening
                        Dim c = server.GetContext()
                        Dim body = New StreamReader(c.Request.InputStream).ReadToEnd()
                        If c.Request.Url.AbsolutePath = "/gz" Then
                            ' gbk text, gzipped, as a server may send it
                            c.Response.ContentType = "text/plain; charset=gbk"
                            c.Response.AddHeader("Content-Encoding", "gzip")
                            Dim ms As New MemoryStream
                            Using z As New Compression.GZipStream(ms, Compression.CompressionMode.Compress, True)
                                Dim t = Text.Encoding.GetEncoding("gbk").GetBytes("中文")
                                z.Write(t, 0, t.Length)
                            End Using
                            c.Response.OutputStream.Write(ms.ToArray, 0, CInt(ms.Length))
                            c.Response.Close()
                            Continue While
                        End If
                        c.Response.AppendCookie(New Cookie("sid", "42"))
                        Dim b = Text.Encoding.UTF8.GetBytes(c.Request.HttpMethod & " " & c.Request.Url.Query & body & " " & c.Request.Headers("X-Tag") & " " & c.Request.Headers("Cookie"))
                        c.Response.OutputStream.Write(b, 0, b.Length)
                        c.Response.Close()
                    End While
                Catch ex As Exception
                End Try
            End Sub) With {.IsBackground = True}
        serve.Start()
        Try
            Cmd.Run("wq=webcreate()")
            Cmd.Run("websettimeout(wq,5000)")
            Cmd.Run("webseturi(wq,""http://127.0.0.1:" & port & "/echo"")")
            Cmd.Run("webaddheader(wq,""X-Tag"",""abc"")")
            Assert.Contains("[ 1.00000000000000 ]", Cmd.Run("webrunget(wq,""a=1"")"))
            Assert.Contains("GET ?a=1 abc", Cmd.Run("webgetresponsetext(wq)"))
            ' The cookie of the first answer, kept in a container, goes with the next request.
            Cmd.Run("wc=webcreatecookiecontainer()")
            Assert.Contains("[ 1.00000000000000 ]", Cmd.Run("webaddcookie(wq,wc)"))
            Cmd.Run("websetcookiecontainer(wq,wc)")
            Assert.Contains("[ 1.00000000000000 ]", Cmd.Run("webrunpost(wq,""b=2"")"))
            Assert.Contains("POST b=2 abc sid=42", Cmd.Run("webgetresponsetext(wq)"))
            Assert.Contains("第1个参数必须为Web对象", Cmd.Run("webgeturi(wnone)"))
            Cmd.Run("webseturi(wq,""http://127.0.0.1:" & port & "/gz"")")
            Assert.Contains("[ 1.00000000000000 ]", Cmd.Run("webrunget(wq,"""")"))
            Assert.Contains("中文", Cmd.Run("webgetresponsetext(wq)"))
        Finally
            server.Stop() : server.Close()
            serve.Join(2000)
        End Try
    End Sub

    <Fact>
    Public Sub WindowsRestartedAndClosed()
        Cmd.Run("fw=objcreate(0)")
        Cmd.Run("fpos=[3000,3000]")
        Cmd.Run("setobjposition(fw,fpos)")
        Dim before = Application.OpenForms.Cast(Of Form).ToList
        Assert.Contains("[ 1.00000000000000 ]", Cmd.Run("windowsrestart(fw)"))
        Dim f = Application.OpenForms.Cast(Of Form).Except(before).Single
        Assert.True(f.Visible)
        Assert.Contains("[ 1.00000000000000 ]", Cmd.Run("windowsclose(fw)"))
        Assert.False(Application.OpenForms.Cast(Of Form).Contains(f))
        Assert.Contains("[ 1.00000000000000 ]", Cmd.Run("windowsrefresh()"))
        Assert.Contains("WindowsRefresh不接收参数", Cmd.Run("windowsrefresh(1)"))
    End Sub

    <Fact>
    Public Sub XmlNodesTextAndAttributes()
        Cmd.Run("xd=xmlcreate(""<r><n k='v1'>abc</n><n k='v2'>def</n></r>"")")
        Cmd.Run("xn=xmlselectnode(xd,""/r/n[2]"")")
        Assert.Contains("= def", Cmd.Run("xmlgetinnertext(xn)"))
        Assert.Contains("= v2", Cmd.Run("xmlgetattribute(xn,""k"")"))
        ' Reading the text leaves the nodes as they were: the root keeps its child elements.
        Cmd.Run("xr=xmlselectnode(xd,""/r"")")
        Assert.Contains("= abcdef", Cmd.Run("xmlgetinnertext(xr)"))
        Assert.Contains("<XmlElement>", Cmd.Run("xmlselectnode(xd,""/r/n[2]"")"))
        Assert.DoesNotContain("read-only", Cmd.Run("xmlgetinnertext(xd)"))
        Assert.Contains("未找到节点:/r/q", Cmd.Run("xmlselectnode(xd,""/r/q"")"))
    End Sub

    <Fact>
    Public Sub CoordinatesRotatedByRadians()
        ' A quarter turn of the x-y axes: (1,0) becomes (0,-1) and (0,2) becomes (2,0).
        Cmd.Run("tx=[1,0]") : Cmd.Run("ty=[0,2]") : Cmd.Run("tz=[3,1]")
        Cmd.Run("transf(tx,ty,1.5707963267948966)")
        Dim x = Cmd.Matrix("ansx"), y = Cmd.Matrix("ansy")
        Assert.Equal(0, x(0, 0), 12) : Assert.Equal(2, x(0, 1), 12) : Assert.Equal(-1, y(0, 0), 12) : Assert.Equal(0, y(0, 1), 12)
        ' A quarter turn of the y-z axes: y takes z and z takes -y.
        Cmd.Run("transf(tx,ty,tz,0,1.5707963267948966)")
        y = Cmd.Matrix("ansy") : Dim z = Cmd.Matrix("ansz")
        Assert.Equal(3, y(0, 0), 12) : Assert.Equal(1, y(0, 1), 12) : Assert.Equal(0, z(0, 0), 12) : Assert.Equal(-2, z(0, 1), 12)
        Assert.Contains("transf只接受3、5、6个参数", Cmd.Run("transf(tx,ty,0,0)"))
    End Sub

    <Fact>
    Public Sub KdTreeFindsThePointsWithinARadius()
        ' Distances from (0,0): 0, 1.414, 2, 4.243, 4.472; a leaf holds at most 2 points, so the tree splits.
        Cmd.Run("ktp=[0,0;1,1;2,0;3,3;-4,2]")
        Cmd.Run("ktr=kdtreecreate(ktp,16,1)")
        Cmd.Run("[ktc,kti,ktd]=kdtreesearchradius(ktr,[0,0],2.5)")
        Assert.Equal(3, Cmd.Matrix("ktc")(0, 0))
        Dim i = Cmd.Matrix("kti"), d = Cmd.Matrix("ktd")
        Assert.Equal({1.0, 2.0, 3.0}, Enumerable.Range(0, 3).Select(Function(k) i(k, 0)).OrderBy(Function(v) v))
        Assert.Equal({0.0, 2.0, 4.0}, Enumerable.Range(0, 3).Select(Function(k) d(k, 0)).OrderBy(Function(v) v))
        Assert.Contains("第3个参数有误", Cmd.Run("kdtreesearchradius(ktr,[0,0],-1)"))
    End Sub

    <Fact>
    Public Sub TimerRunsItsCodeUntilStopped()
        Dim mark = Temp("timer.txt"), code = Temp("timer.vb")
        File.Delete(mark)
        File.WriteAllText(code, "Function Main() As String" & vbLf &
                          "System.IO.File.WriteAllText(""" & mark & """, ""tick"")" & vbLf &
                          "Return ""1""" & vbLf & "End Function")
        Cmd.Run("tc=txtread(""" & code & """)")
        Cmd.Run("tm=timercreate()")
        Assert.Contains("[ 1.00000000000000 ]", Cmd.Run("timersettime(tm,50)"))
        Assert.Contains("[ 1.00000000000000 ]", Cmd.Run("timersetcode(tm,tc)"))
        Try
            Assert.Contains("[ 1.00000000000000 ]", Cmd.Run("timerrun(tm)"))
            Dim sw = Diagnostics.Stopwatch.StartNew()
            While Not File.Exists(mark) AndAlso sw.ElapsedMilliseconds < 30000
                Application.DoEvents() : Thread.Sleep(20)
            End While
        Finally
            Cmd.Run("timerstop(tm)")
        End Try
        Assert.Equal("tick", File.ReadAllText(mark))
        File.Delete(mark)
        For i = 1 To 10
            Application.DoEvents() : Thread.Sleep(20)
        Next
        Assert.False(File.Exists(mark))
        Assert.Contains("timerSetFixed仅接受1-2个参数", Cmd.Run("timersetfixed(tm,1,2)"))
    End Sub

    <Fact>
    Public Sub ExponentialSmoothingForecasts()
        ' Simple: s0 = 1, alpha = 0.5: 1, 1, 1.5, 2.25, 3.125.
        Assert.Contains("[ 1.00000000000000    1.00000000000000    1.50000000000000    2.25000000000000    3.12500000000000 ]", Cmd.Run("forecastexpsmooth1([1,2,3,4,5])"))
        ' Holt: level 1 (factor 0.5), trend 1 (factor 0.5): forecasts 2, 2.25, 2.8125, ...; two
        ' slots past the data continue the last level and trend.
        Dim r = Cmd.Run("forecastexpsmooth2([1,2,3,4,5],7)")
        Assert.Contains("[ 2.00000000000000    2.25000000000000    2.81250000000000    3.64062500000000    4.64453125000000    5.73535156250000    6.64843750000000 ]", r)
        Assert.Contains("第1个参数有误", Cmd.Run("forecastexpsmooth1([1,2])"))
    End Sub

    <Fact>
    Public Sub TTestsAndNormalIntervals()
        Cmd.Run("ta=[1,2,3,4,5]") : Cmd.Run("tb=[2,4,6,8,11]")
        ' mean 3, s = 1.5811, t(0.975, 4) = 2.7764: 3 ± 1.9632.
        Assert.Contains("[ 1.03675683852", Cmd.Run("normalintervalavg(ta)"))
        ' sqrt(4·2.5/11.1433) and sqrt(4·2.5/0.4844).
        Assert.Contains("0.94731267", Cmd.Run("normalintervalstd(ta)"))
        ' variance ratio 2.5/12.2 over and times F(0.975; 4, 4) = 9.6045.
        Dim v = Cmd.Run("normalintervalstdtwo(ta,tb)")
        Assert.Contains("[ 0.02133556", v) : Assert.Contains("1.968141", v)
        Assert.Contains("[ 1.00000000000000 ]", Cmd.Run("testt1(ta,3)"))
        Assert.Contains("[ 0.00000000000000 ]", Cmd.Run("testt1(ta,6)"))
        ' pooled: sp² = (10 + 48.8)/8, t = -3.2/sqrt(7.35·0.4) = -1.8663 < 2.306: accepted.
        Assert.Contains("[ 1.00000000000000   -1.8662778992", Cmd.Run("testt2(ta,tb)"))
        Assert.Contains("第3个参数的范围在[0,1]", Cmd.Run("testt1(ta,3,2)"))
    End Sub

    <Fact>
    Public Sub RotationsQuaternionsAndPoses()
        ' A quarter turn about z.
        Assert.Contains("1.57079632679490", Cmd.Run("slam_rtov([0,-1,0;1,0,0;0,0,1])"))
        Dim q = Cmd.Run("slam_vtoq([0,0,1.5707963267949])")
        Assert.Contains("[ 0.70710678118654", q) : Assert.Contains("0.70710678118654 ]", q)
        Dim r = Cmd.Run("slam_qtor([0.70710678118654,0,0,0.70710678118654])")
        Assert.Contains("-1.00000000000000    0.00000000000000" & vbLf & "  1.00000000000000", r.Replace(vbCr, ""))
        ' SO3 Jacobians of that turn: sinθ/θ = (1 - cosθ)/θ = 2/π; the right one is the left one transposed.
        Assert.Contains("[ 0.63661977236758   -0.63661977236758", Cmd.Run("slam_so3_jl([0,0,1.5707963267949])"))
        Assert.Contains("[ 0.63661977236758    0.63661977236758", Cmd.Run("slam_so3_jr([0,0,1.5707963267949])"))
        Cmd.Run("sr=[0,-1,0;1,0,0;0,0,1]") : Cmd.Run("st=[1;2;3]")
        Dim t = Cmd.Run("slam_se3(sr,st)")
        Assert.Contains("1.00000000000000    0.00000000000000    0.00000000000000    2.00000000000000", t)
        ' log of that pose: rotation (0,0,π/2), translation J⁻¹t = (3π/4, π/4, 3).
        Dim v = Cmd.Run("slam_se3_ttov([0,-1,0,1;1,0,0,2;0,0,1,3;0,0,0,1])")
        Assert.Contains("2.35619449019", v) : Assert.Contains("0.78539816339", v)
        Assert.Contains("参数必须为3*3的矩阵变量", Cmd.Run("slam_rtov([1,2;3,4])"))
    End Sub

    <Fact>
    Public Sub FilesCompressedAndUnpacked()
        Dim src = Temp("pack.txt"), gz = Temp("pack.gz"), outDir = Temp("unpack"), zip = Temp("pack.zip")
        If Directory.Exists(outDir) Then Directory.Delete(outDir, True)
        Directory.CreateDirectory(outDir)
        File.WriteAllText(src, "abcabcabcabcabcabc packed")
        Assert.Contains("[ 1.00000000000000 ]", Cmd.Run("filecompress(""" & src & """,""" & gz & """)"))
        Assert.Contains("[ 1.00000000000000 ]", Cmd.Run("filedecompress(""" & gz & """,""" & outDir & """)"))
        Assert.Equal("abcabcabcabcabcabc packed", File.ReadAllText(Path.Combine(outDir, "cmdE_pack.txt")))
        File.Delete(Path.Combine(outDir, "cmdE_pack.txt"))
        Assert.Contains("[ 1.00000000000000 ]", Cmd.Run("winrarcompress(""" & src & """,""" & zip & """)"))
        Assert.Contains("[ 1.00000000000000 ]", Cmd.Run("winrardecompress(""" & zip & """,""" & outDir & """)"))
        Assert.Equal("abcabcabcabcabcabc packed", File.ReadAllText(Path.Combine(outDir, "cmdE_pack.txt")))
        Assert.Contains("第2个参数有误", Cmd.Run("winrardecompress(""" & zip & """,""" & Temp("nofolder") & """)"))
        Directory.Delete(outDir, True)
    End Sub

    <Fact>
    Public Sub ArchiveUnpackedIntoAVectorOfFolders()
        Dim src = Temp("pack2.txt"), zip = Temp("pack2.zip")
        File.WriteAllText(src, "packed")
        Assert.Contains("[ 1.00000000000000 ]", Cmd.Run("winrarcompress(""" & src & """,""" & zip & """)"))
        Cmd.Run("wd=symvectorcreate(""" & Temp("o1") & """,""" & Temp("o2") & """)")
        Assert.Contains("第1,2个参数向量大小不一致", Cmd.Run("winrardecompress(""" & zip & """,wd)"))
    End Sub

    <Fact>
    Public Sub BigNumbers()
        Assert.Contains("= 121932631112635269", Cmd.Run("bgmul(123456789,987654321)"))
        Assert.Contains("= 15511210043330985984000000", Cmd.Run("bgfactorial(25)"))
        Assert.Contains("= 1267650600228229401496703205376", Cmd.Run("bgpow(2,100)"))
        Assert.Contains("= 21", Cmd.Run("bggcd(1071,462)"))
        Assert.Contains("2^3*3^2*5", Cmd.Run("bgintegerexpression(360)"))
        Assert.Contains("数据有误", Cmd.Run("bgadd(1,bgnone)"))
    End Sub

    <Fact>
    Public Sub SymbolicExpressionsParsedAndSimplified()
        Assert.Contains("= 5*x^2", Cmd.Run("symmatrixtostring(""x*x*2+3*x*x"")"))
        Assert.Contains("= y", Cmd.Run("symmatrixtostring(""x-x+y"")"))
        Assert.Contains("= (x+1)^3", Cmd.Run("symmatrixtostring(""(x+1)*(x+1)*(1+x)"")"))
        Assert.Contains("= 5*x*y-y", Cmd.Run("symmatrixtostring(""2*x*y+3*y*x-y"")"))
        Assert.Contains("= x*y", Cmd.Run("symmatrixtostring(""x^2*y/x"")"))
        Assert.Contains("表达式有误x^2+", Cmd.Run("symmatrixtostring(""x^2+"")"))
        Assert.Contains("= sin(x)+2*y", Cmd.Run("symmatrixtostring(""Sin(X)+2*Y"")"))
    End Sub

    <Fact>
    Public Sub SymbolicDerivativesAndTaylorExpansion()
        Cmd.Run("sd1=symmatrixdiff(""x^2*y+sin(x)"",""x"")")
        Assert.Contains("= 2*x*y+cos(x)", Cmd.Run("symmatrixtostring(sd1)"))
        Cmd.Run("sd2=symmatrixdiff(""x^3*x"",""x"",2)")
        Assert.Contains("= 12*x^2", Cmd.Run("symmatrixtostring(sd2)"))
        Cmd.Run("st1=symmatrixtaylor(""exp(x)"",""x"",0,3)")
        Assert.Contains("= x+0.5*x^2+0.166666666666667*x^3+1", Cmd.Run("symmatrixtostring(st1)"))
        Assert.Contains("SymMatrixDiff仅接收1-3个变量", Cmd.Run("symmatrixdiff(""x"",""x"",1,2)"))
    End Sub

    <Fact>
    Public Sub SymbolicSubstitutionEvaluationAndMatrices()
        Cmd.Run("sr1=symmatrixreplace(""x^2+y"",""x"",""3"")")
        Assert.Contains("= y+9", Cmd.Run("symmatrixtostring(sr1)"))
        Cmd.Run("sr2=symmatrixreplace(""x^2+y"",""x"",""3"",""y"",""1"")")
        Assert.Contains("[ 10.0000000000000 ]", Cmd.Run("symmatrixtomatrix(sr2)"))
        Cmd.Run("sz=symmatrixaxisso3(""t"",""z"")")
        Assert.Contains("[ 3.00000000000000    3.00000000000000 ]", Cmd.Run("symmatrixsize(sz)"))
        Cmd.Run("szd=symmatrixdet(sz)")
        Assert.Contains("= cos(t)^2+sin(t)^2", Cmd.Run("symmatrixtostring(szd)"))
        Cmd.Run("sz2=symmatrixmul(sz,sz)")
        Assert.Contains("-2*cos(t)*sin(t)", Cmd.Run("symmatrixtostring(sz2)"))
        Assert.Contains("SymMatrixReplace仅接收1+2n个变量", Cmd.Run("symmatrixreplace(""x"",""x"")"))
    End Sub

    ''' <summary>The tree of the formula f with x set to x0: its value.</summary>
    Private Shared Function SymTreeAt(f As Global.plugin.ClassSymVar, x0 As Double) As Double
        f.ReplaceDouble("x", x0)
        Assert.Equal(CByte(0), f.type)
        Return f.d
    End Function

    <Fact>
    Public Sub SymbolicTreeTakesRemainders()
        ' "%" as "*" and "/", from the left: 2*4%3+1 = 3, 10%4*3 = 6
        Assert.Equal(3.0, SymTreeAt(New Global.plugin.ClassSymInit().getValue("x*2%3+1"), 4))
        Assert.Equal(6.0, SymTreeAt(New Global.plugin.ClassSymInit().getValue("10%4*x"), 3))
        Assert.Equal("x%3", New Global.plugin.ClassSymInit().getValue("x%3").express)
        ' (2*x)%3 and x%3 are no like terms: 4%3+2%3 = 3
        Assert.Equal(3.0, SymTreeAt(New Global.plugin.ClassSymInit().getValue("2*x%3+x%3"), 2))
    End Sub

    ''' <summary>The derivative by x of the function of type code t at u = 2*x, at x = x0.</summary>
    Private Shared Function SymTreeDiffAt(t As Byte, x0 As Double) As Double
        Dim f As New Global.plugin.ClassSymVar With {.type = t, .d = 1}
        f.x(0) = New Global.plugin.ClassSymInit().getValue("2*x")
        f.Norm()
        Return SymTreeAt(f.Diff("x"), x0)
    End Function

    <Fact>
    Public Sub SymbolicTreeDerivativesOfHyperbolicFunctions()
        ' u = 2*x, du/dx = 2; at x = 0.3, u = 0.6, and acsch also at x = -0.3
        Dim u = 0.6
        Assert.Equal(-2 / Math.Sinh(u) ^ 2, SymTreeDiffAt(41, 0.3), 10) ' coth
        Assert.Equal(-2 * Math.Tanh(u) / Math.Cosh(u), SymTreeDiffAt(39, 0.3), 10) ' sech
        Assert.Equal(-2 * Math.Cosh(u) / Math.Sinh(u) ^ 2, SymTreeDiffAt(40, 0.3), 10) ' csch
        Assert.Equal(-2 / (u * Math.Sqrt(1 - u * u)), SymTreeDiffAt(37, 0.3), 10) ' asech
        Assert.Equal(-2 / (u * Math.Sqrt(1 + u * u)), SymTreeDiffAt(38, 0.3), 10) ' acsch
        Assert.Equal(-2 / (u * Math.Sqrt(1 + u * u)), SymTreeDiffAt(38, -0.3), 10)
        Assert.Equal(0.0, SymTreeDiffAt(19, 0.3)) ' round
    End Sub

    <Fact>
    Public Sub RationalFunctionFitted()
        ' y = (1 + 2x)/(1 + 0.5x) at x = 1..6.
        Cmd.Run("rx=[1;2;3;4;5;6]")
        Cmd.Run("ry=[2;2.5;2.8;3;3.142857142857143;3.25]")
        Dim r = Cmd.Run("[rp,rq]=rationalfit(rx,ry,1,1)")
        Assert.Contains("[ 1.0000000000", r.Replace("0.9999999999", "1.0000000000"))
        Assert.Contains("2.00000000", r.Replace("1.99999999", "2.00000000"))
        Assert.Contains("0.50000000", r.Replace("0.49999999", "0.50000000"))
        Assert.Contains("第1、2个矩阵变量维数不正确", Cmd.Run("rationalfit(rx,[1;2],1,1)"))
    End Sub

    <Fact>
    Public Sub ValueMapsDrawn()
        Dim r = Cmd.Run("[mp,mz]=mapvalue(""x+y"",0,1,"""","""","""","""",3)")
        Assert.Contains("<Bitmap>", r)
        Assert.Contains("[ 0.00000000000000    0.50000000000000    1.00000000000000", r)
        Assert.Contains("1.00000000000000    1.50000000000000    2.00000000000000 ]", r)
        Assert.Contains("<Bitmap>", Cmd.Run("mp2=mapvalue2([1,2;3,4],4)"))
        Assert.Contains("第1个参数:表达式有误", Cmd.Run("mapvalue(""x+"",0,1)"))
    End Sub

    <Fact>
    Public Sub MomentsOfInertiaOfAPolygon()
        ' A 2 × 1 rectangle about its centroid: b·h³/12 and h·b³/12.
        Cmd.Run("mx=[0,2,2,0]") : Cmd.Run("my=[0,0,1,1]")
        Assert.Contains("[ 0.1666666666", Cmd.Run("mechmoi(mx,my)"))
        Assert.Contains("0.6666666666", Cmd.Run("mechmoi(mx,my,1,0.5)"))
        ' about the corner (0, 0): 1/3·b·h³ = 2/3 and 1/3·h·b³ = 8/3, product of inertia b²h²/4 = 1.
        Dim c = Cmd.Run("mechmoi(mx,my,0,0)")
        Assert.Contains("[ 0.666666666", c) : Assert.Contains("2.666666666", c) : Assert.Contains("1.00000000000000 ]", c)
        Cmd.Run("mx2=[0,1]") : Cmd.Run("my2=[0,1]")
        Assert.Contains("x与y的长度必须相同且不少于3个点", Cmd.Run("mechmoi(mx2,my2)"))
    End Sub

    <Fact>
    Public Sub WaveFileWritten()
        Dim f = Temp("tone.wav")
        Cmd.Run("mk=[0;0.5;-1]")
        Assert.Contains(f, Cmd.Run("musicwavcreate(mk,""" & f & """,8000,16)"))
        Dim b = File.ReadAllBytes(f)
        Assert.Equal(44 + 6, b.Length)
        Assert.Equal("RIFF", Text.Encoding.ASCII.GetString(b, 0, 4))
        Assert.Equal(8000, BitConverter.ToInt32(b, 24))
        Assert.Equal(16, BitConverter.ToInt16(b, 34))
        Assert.Equal(CShort(0), BitConverter.ToInt16(b, 44))
        Assert.Equal(CShort(16384), BitConverter.ToInt16(b, 46))
        Assert.Equal(CShort(-32767), BitConverter.ToInt16(b, 48))
        File.Delete(f)
        Assert.Contains("第4个参数只能是8或16", Cmd.Run("musicwavcreate(mk,""" & f & """,8000,12)"))
    End Sub
End Class
