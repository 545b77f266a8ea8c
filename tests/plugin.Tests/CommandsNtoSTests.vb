Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' The commands n to s typed into the command box, one test per job, each with
''' a harmless mistake that the command's code reports. Expected values are worked out by hand.
''' </summary>
Public Class CommandsNtoSTests
    Private Shared Function Temp(name As String) As String
        Return IO.Path.Combine(IO.Path.GetTempPath, "nts_" & name)
    End Function

    Private Shared Function Obj(name As String) As Object
        Dim f = Cmd.Main()
        Return f.ObjVar_(f.GetObjIndex(name)).Value
    End Function

    <Fact>
    Public Sub NonlinearFittingAndSolving()
        ' least squares line through (1,3.1)..(5,11.1): slope 1.99, intercept 1.05; the data
        ' column shares the name x with the variable of the model
        Cmd.Run("x=[1;2;3;4;5]")
        Cmd.Run("y=[3.1;4.9;7.2;8.8;11.1]")
        Cmd.Run("nfa=nlinfitlm(""a*x+b"",""a,b"",""x"",[y,x])")
        Assert.Equal(1.99, Cmd.Matrix("nfa")(0, 0), 6) : Assert.Equal(1.05, Cmd.Matrix("nfa")(1, 0), 6)
        Cmd.Run("nsx=nlinsolve(""x^3-8,y-x-1"",""x,y"")")
        Assert.Equal(2, Cmd.Matrix("nsx")(0, 0), 6) : Assert.Equal(3, Cmd.Matrix("nsx")(1, 0), 6)
        Assert.Contains("第3,4个变量维度不对应", Cmd.Run("nlinfitlm(""a*x+b"",""a,b"",""x"",[y,x,x])"))
    End Sub

    <Fact>
    Public Sub MultiPeakFitGivesTheLorentzAmplitudeInDataUnits()
        ' y = 1 + 8/((x-10)^2+4) on x = 0, 0.5 .. 20: amplitude 8, centre 10, half width 2
        Dim rows = Enumerable.Range(0, 41).Select(Function(i) String.Format(Globalization.CultureInfo.InvariantCulture, "{0},{1:R}", i / 2, 1 + 8 / ((i / 2 - 10) ^ 2 + 4)))
        Cmd.Run("mpd=[" & String.Join(";", rows) & "]")
        Cmd.Run("[mpe,mp0,mpg,mpl]=multipeakfit(mpd,0,1)")
        Assert.InRange(Cmd.Matrix("mpl")(0, 0), 7.9, 8.1)
    End Sub

    <Fact>
    Public Sub ConstrainedOptimisation()
        ' minimum of (x-1)^2+(y-2)^2 with x+y<1 and x>0.5: the corner (0.5, 0.5)
        Dim r = Cmd.Run("nlinprog(""(x-1)^2+(y-2)^2"",""x+y<1,x>0.5"",""x,y"")")
        Assert.Contains("0.49999", r) : Assert.Contains("0.50000", r)
        Assert.Contains("约束条件有误:x+y", Cmd.Run("nlinprog(""x^2"",""x+y"",""x,y"")"))
    End Sub

    <Fact>
    Public Sub ConfidenceIntervalsAndQQData()
        ' mean 3, s = sqrt(2.5), z(0.95) = 1.959964: 3 -/+ 1.385904
        Dim r = Cmd.Run("normalconfidenceinterval([1,2,3,4,5],0.95)")
        Assert.Contains("1.614096", r) : Assert.Contains("4.385903", r)
        ' known sigma 2: 3 -/+ 1.959964*2/sqrt(5) = 1.753
        Assert.Contains("1.246954", Cmd.Run("normalconfidenceinterval([1,2,3,4,5],0.95,2)"))
        r = Cmd.Run("normalcpdata([3,1,2,5,4])")
        Assert.Matches("1\.0+\s+2\.0+\s+3\.0+\s+4\.0+\s+5\.0+", r)
        Assert.Contains("第2个参数必须在(0,1)之间", Cmd.Run("normalconfidenceinterval([1,2,3],1.5)"))
    End Sub

    <Fact>
    Public Sub ObjectsAndControls()
        Using d As New Dialogs()
            Cmd.Run("nf=objcreate(0)")
            Cmd.Run("nb=objcreatebytype(""System.Windows.Forms.Button"")")
            Cmd.Run("setobjtext(nb,""OK"")")
            Cmd.Run("objaddchild(nf,nb)")
            Dim form As Form = Obj("nf"), button As Button = Obj("nb")
            Assert.Same(form, button.Parent)
            Assert.Equal("OK", button.Text)
            Assert.Contains("0.0000", Cmd.Run("objisnothing(nb)"))
            Cmd.Run("objremovechild(nf,nb)")
            Assert.Empty(form.Controls)
            Assert.Contains("找不到类型:No.Such.Type", Cmd.Run("objcreatebytype(""No.Such.Type"")"))
            form.Dispose()
        End Using
    End Sub

    Private Shared Function PlotWindow(Of T As Form)(line As String) As T
        Cmd.Run(line)
        Dim w = Application.OpenForms.OfType(Of T).LastOrDefault
        Assert.NotNull(w)
        Return w
    End Function

    <Fact>
    Public Sub PlottingCommands()
        Using d As New Dialogs()
            Cmd.Run("pt=[0,1,2]")
            Dim p = PlotWindow(Of Global.plugin.二维绘图)("plotyy(pt,[1,4,9],pt,[30,20,10])")
            Dim lines = p.DrawCurve1.Lines
            p.Close()
            Assert.Equal(2, lines.Length)
            Assert.Equal(New Double() {1, 4, 9}, lines(0).y)
            Assert.True(lines(0).YAxisIsLeft) : Assert.False(lines(1).YAxisIsLeft)
            Assert.Equal(Color.Red.ToArgb, lines(0).Pen.Color.ToArgb) : Assert.Equal(Color.Blue.ToArgb, lines(1).Pen.Color.ToArgb)
            ' r = 2 at 0 and pi/2: the points (2,0) and (0,2)
            p = PlotWindow(Of Global.plugin.二维绘图)("plotpolar([0,1.5707963267949],[2,2])")
            Dim c = p.DrawCurve1.Lines(0)
            p.Close()
            Assert.Equal(2, c.x(0), 9) : Assert.Equal(0, c.y(0), 9) : Assert.Equal(0, c.x(1), 9) : Assert.Equal(2, c.y(1), 9)
            Dim b = PlotWindow(Of Global.plugin.Form_PlotBar)("plotbar([3,1,2])")
            b.Close()
            Assert.Contains("PlotYY函数接受参数不能少于4个", Cmd.Run("plotyy(pt,pt)"))
        End Using
    End Sub

    <Fact>
    Public Sub PlaneFitting()
        ' the points lie on z = 2x + 3y + 1
        Dim r = Cmd.Run("planefit([0,0,1;1,0,3;0,1,4;1,1,6])")
        Assert.Matches("2\.0+\s+3\.0+\s+1\.0+", r)
        ' through (1,0,0), (0,1,0), (0,0,1): x + y + z - 1 = 0
        Assert.Matches("1\.0+\s+1\.0+\s+1\.0+\s+-1\.0+", Cmd.Run("planeequ([1,0,0;0,1,0;0,0,1])"))
        Assert.Contains("三点共线,无法确定平面", Cmd.Run("planeequ([0,0,0;1,1,1;2,2,2])"))
    End Sub

    <Fact>
    Public Sub Polynomials()
        ' (x-1)(x-2)(x-3) = x^3 - 6x^2 + 11x - 6; its values at 0 and 4 are -6 and 6
        Assert.Matches("1\.0+\s+-6\.0+\s+11\.0+\s+-6\.0+", Cmd.Run("polycreate([1,2,3])"))
        Assert.Matches("-6\.0+\s+6\.0+", Cmd.Run("polyvalue([1,-6,11,-6],[0,4])"))
        Assert.Contains("(x-1)*(x-2)*(x-3)", Cmd.Run("polyroot([1,-6,11,-6])"))
        ' complex roots 0 ± 2i give x^2 + 4; a leading coefficient 2 is taken out of every term
        Assert.Contains("(x^2+0*x+4)", Cmd.Run("polyroot([1,0,4])"))
        Assert.Contains("2*(x-2)*(x-1)", Cmd.Run("polyroots2([2,-6,4])"))
        Assert.Contains("2*(x^2+4)", Cmd.Run("polyroots2([2,0,8])"))
        ' x + 2 plus x^2, and (x^2 - 1) / (x + 1) = x - 1
        Assert.Matches("1\.0+\s+1\.0+\s+2\.0+", Cmd.Run("polyadd([1,2],[1,0,0])"))
        Assert.Matches("1\.0+\s+-1\.0+", Cmd.Run("polydiv([1,0,-1],[1,1])"))
        Assert.Contains("第2个参数不能为零多项式", Cmd.Run("polydiv([1,0,-1],[0])"))
    End Sub

    <Fact>
    Public Sub PoissonDistributionIsTheCdf()
        ' P(X <= 1) for mean 2: e^-2 (1 + 2)
        Cmd.Run("pd=poissondistribution(2,1)")
        Assert.Equal(3 * Math.Exp(-2), Cmd.Matrix("pd")(0, 0), 6)
    End Sub

    <Fact>
    Public Sub ComplexNumberEquations()
        ' x^2 + 4 = 0 from the start 1+1i: x = 2i
        Cmd.Run("pz=pluralsolveequation(""x^2+4"",""x"")")
        Dim z = Cmd.Matrix("pz")
        Assert.Equal(0, z(0, 0), 6) : Assert.Equal(2, Math.Abs(z(1, 0)), 6)
        Assert.Contains("PluralSolveEquation接受参数个数不低于2个", Cmd.Run("pluralsolveequation(""x^2+4"")"))
    End Sub

    <Fact>
    Public Sub OrdinaryDifferentialEquations()
        ' y1' = y2, y2' = -y1 from (0, 1): sin and cos at 1 and 2
        Dim r = Cmd.Run("odesolverk4(""y2;-y1"",0,[0,1],[1,2])")
        Assert.Matches("0\.8414709\d+\s+0\.5403023\d+\s+0\.9092974\d+\s+-0\.4161468", r)
        ' the rate k of y' = -k y fitted to y(1) = e^-0.5, y(2) = e^-1
        Cmd.Run("ok=odenlinfitrk4(""-k*y"",""k"",1,0,1,[1;2],[0.60653065971;0.36787944117],0.01,1e-12,20)")
        Assert.Equal(0.5, Cmd.Matrix("ok")(0, 0), 6)
        Assert.Contains("第2个参数", Cmd.Run("odesolverk4(""-y"",""a"",1,1)"))
    End Sub

    <Fact>
    Public Sub IncomeTax()
        ' 10000 - 5000 = 5000 taxable: 3000*3% + 2000*10% = 290
        Assert.Matches("290\.0+\s+9710\.0+", Cmd.Run("paytax(10000)"))
        ' taxable 20000-5000-1000-2000 = 12000: 90 + 9000*10% = 990, left 20000-2000-990
        Assert.Matches("990\.0+\s+17010\.0+", Cmd.Run("paytax(20000,5000,1000,2000)"))
        ' the income that leaves 9710 after tax is 10000
        Assert.Matches("10000\.0+\s+290\.0+", Cmd.Run("paytaxinv(9710)"))
        ' cumulative: 15000*3% = 450, 30000 -> 900, 45000 -> 1080+900 = 1980
        Assert.Matches("450\.0+\s+450\.0+\s+1080\.0+", Cmd.Run("paytaxsum([20000,20000,20000])"))
        Assert.Contains("第1个参数不能小于0", Cmd.Run("paytax(-5)"))
    End Sub

    <Fact>
    Public Sub AmountInCapitalNumerals()
        ' 2.999 rounds up to 3 yuan; 10^16 is a fifth 4-digit group, one 亿亿
        Assert.Contains("叁元整 = 3", Cmd.Run("rmbinword(2.999)"))
        Assert.Contains("壹亿亿元整 = 10000000000000000", Cmd.Run("rmbinword(10000000000000000)"))
    End Sub

    <Fact>
    Public Sub SoundWaveFile()
        Dim f = Temp("sound.wav")
        Assert.Matches("正在播放|声音文件已生成", Cmd.Run("playvolice([0,0.5,-1],8000,16,1,""" & f & """)"))
        Dim b = IO.File.ReadAllBytes(f)
        IO.File.Delete(f)
        Assert.Equal("RIFF", Text.Encoding.ASCII.GetString(b, 0, 4))
        Assert.Equal(8000, BitConverter.ToInt32(b, 24))
        Assert.Equal(6, BitConverter.ToInt32(b, 40))
        Assert.Equal(New Short() {0, 16384, -32767}, {BitConverter.ToInt16(b, 44), BitConverter.ToInt16(b, 46), BitConverter.ToInt16(b, 48)})
        Assert.Contains("第3个参数只能为8或16", Cmd.Run("playvolice([0,0.5],8000,12)"))
    End Sub

    <Fact>
    Public Sub PythonScript()
        Assert.Contains("= 42", Cmd.Run("python(""print(6*7)"")"))
        Assert.Contains("= hello!", Cmd.Run("python(""import sys; print(sys.argv[1]+'!')"",""hello"")"))
        Assert.Contains("bad input", Cmd.Run("python(""raise SystemExit('bad input')"")"))
    End Sub

    <Fact>
    Public Sub Quaternions()
        Assert.Matches("2\.0+\s+3\.0+\s+4\.0+\s+5\.0+", Cmd.Run("quaternionadd([1,2,3,4],[1,1,1,1])"))
        ' (1+2i+3j+4k)(5+6i+7j+8k) = -60 + 12i + 30j + 24k
        Assert.Matches("-60\.0+\s+12\.0+\s+30\.0+\s+24\.0+", Cmd.Run("quaternionmul([1,2,3,4],[5,6,7,8])"))
        ' the inverse is the conjugate over |q|^2 = 30
        Assert.Contains("-0.1333333", Cmd.Run("quaternioninv([1,2,3,4])"))
        Assert.Contains("5.0000", Cmd.Run("quaternionabs([1,2,2,4])"))
        Assert.Contains("第1个参数不是四元数(需4个元素)", Cmd.Run("quaternionabs([1,2])"))
    End Sub

    <Fact>
    Public Sub RandomNumbers()
        ' s = 3 s mod 7 from 1: 3, 2, 6 over 7
        Dim r = Cmd.Run("randlcg(3,0,1,3,7,0)")
        Assert.Contains("0.42857142", r) : Assert.Contains("0.28571428", r) : Assert.Contains("0.85714285", r)
        Assert.Matches("0\.50+\s+0\.250+\s+0\.750+\s+0\.1250+", Cmd.Run("randhalton(4)"))
        Assert.Matches("0\.50+\s+0\.250+\s+0\.750+\s+0\.1250+", Cmd.Run("randhalton(4,2)"))
        Cmd.Run("rn=randnorm(10,0.001,5)")
        Dim vals = Cmd.Matrix("rn").Cast(Of Double).ToList
        Assert.Equal(5, vals.Count)
        Assert.All(vals, Sub(x) Assert.InRange(x, 9.99, 10.01))
        Assert.True(vals.Distinct.Count > 1)
        ' a shuffle and its inverse with the same seed give the order back
        Cmd.Run("rq=[1,2,3,4,5,6]")
        Assert.DoesNotMatch("1\.0+\s+2\.0+\s+3\.0+\s+4\.0+\s+5\.0+\s+6\.0+", Cmd.Run("randshuff(rq,3)"))
        Assert.Matches("1\.0+\s+2\.0+\s+3\.0+\s+4\.0+\s+5\.0+\s+6\.0+", Cmd.Run("randshuffinv(rq,3)"))
        Assert.Contains("第1个参数不能小于1", Cmd.Run("rand(0)"))
        ' 30 integers from 0..100: whole numbers, also where the range is split about a moved middle
        Cmd.Run("ri=randint(30,0,100,10,5)")
        Assert.All(Cmd.Matrix("ri").Cast(Of Double), Sub(x) Assert.Equal(Math.Round(x), x))
        ' type 4 draws from the ten digits and the capitals, one character each
        Assert.Matches("(?m)^rsy = [0-9A-Z]{3000}\r?$", Cmd.Run("rsy=randsym(3000,"""",4)"))
    End Sub

    <Fact>
    Public Sub RockMechanics()
        ' elastic (p0 10, pi 0, sigma_ci 100, mb 10): sr = 10(1 - 1/r^2), st = 10(1 + 1/r^2),
        ' u = 10/(2G r) with G = 10000/2.5
        Dim r = Cmd.Run("rockaxissymhbr([1,2],10,0,100,10)")
        Assert.Matches("1\.0+\s+0\.0+\s+20\.0+\s+0\.001250+", r)
        Assert.Matches("2\.0+\s+7\.50+\s+12\.50+\s+0\.0006250+", r)
        ' plastic (sigma_ci 10, mb 1, s 1): S0 = 2, Pcr = (1-sqrt(33))^2/16, rp = exp(2(sqrt(Pcr)-1))
        ' = 1.451052; the radii run from 1 to 5 rp in 49 steps, the wall takes sr = 0, st = 10
        r = Cmd.Run("rockaxissymhb(10,0,10,1)")
        Assert.Matches("1\.0+\s+0\.0+\s+10\.0+", r)
        Assert.Contains("7.2552", r)
        Assert.Contains("半径不能小于r0", Cmd.Run("rockaxissymhbr([0.5],10)"))
    End Sub

    <Fact>
    Public Sub RegularExpressionSearch()
        Assert.Contains("= 12;345;6", Cmd.Run("regularexpressionfind(""a12b345c6"",""\d+"","";"")"))
        Dim r = Cmd.Run("regularexpressions(""[a-z]\d"",""a1b22"")")
        Assert.Contains("1:a1", r) : Assert.Contains("2:b2", r)
        Assert.Contains("正则表达式有误", Cmd.Run("regularexpressionfind(""abc"",""("")"))
    End Sub

    <Fact>
    Public Sub SparseMatrices()
        Cmd.Run("sm=[4,0,1;0,3,0;1,0,2]")
        ' triplets value,row,col of the five non-zeros
        Dim r = Cmd.Run("sp=sparsecreate(sm)")
        Assert.Matches("4\.0+\s+1\.0+\s+1\.0+\s+1\.0+\s+1\.0+\s+3\.0+", r)
        Assert.Matches("5\.0+\s+3\.0+\s+3\.0+", Cmd.Run("sparsemul(sp,[1;1;1])"))
        Assert.Matches("4\.0+\s+0\.0+\s+1\.0+\s+0\.0+\s+3\.0+", Cmd.Run("sparsereturn(sp)"))
        ' the largest eigenvalue of [[4,1],[1,2]] (and 3): 3 + sqrt(2)
        Assert.Contains("最大特征值:4.41421", Cmd.Run("sparseeigmax(sp)"))
        r = Cmd.Run("solvesparsecg(sp,[5;3;3])")
        ' conjugate gradients reach the solution in at most 3 steps (index 0 to 2)
        Assert.Matches("迭代次数:[0-2] ", r)
        Assert.Matches("(0\.9999|1\.0000)\d*\s+(0\.9999|1\.0000)\d*\s+(0\.9999|1\.0000)", r)
        Assert.Contains("第2个参数的长度应为3", Cmd.Run("sparsemul(sp,[1;1])"))
    End Sub

    <Fact>
    Public Sub SparseCgRefusesANonSymmetricMatrix()
        Cmd.Run("spn=sparsecreate([2,1;0,3])")
        Assert.Contains("第1个参数必须为对称矩阵", Cmd.Run("solvesparsecg(spn,[1;1])"))
    End Sub

    <Fact>
    Public Sub SparseBicgstabEndsA3x3InThreeSteps()
        Cmd.Run("spb=sparsecreate([3,1,0;0,2,1;1,0,4])")
        Assert.Matches("迭代次数:[0-2] ", Cmd.Run("sbx=solvesparsebicgs(spb,[1;2;3])"))
        Dim x = Cmd.Matrix("sbx")
        Assert.Equal(0.12, x(0, 0), 12) : Assert.Equal(0.64, x(1, 0), 12) : Assert.Equal(0.72, x(2, 0), 12)
    End Sub

    <Fact>
    Public Sub SparseSolverRefusalShowsNoAnswer()
        Dim r As String = Cmd.Run("solvesparsegmres(sparsecreate([1,2;3,4;5,6]),[1;2;3])")
        Assert.Contains("第1个参数必须为方阵", r) : Assert.DoesNotContain("ans", r)
        r = Cmd.Run("solvesparseldl(sparsecreate([0,1;1,0]),[1;2])")
        Assert.Contains("稀疏矩阵奇异", r) : Assert.DoesNotContain("ans", r)
        Assert.Matches("0\.0909090\d*\s+0\.6363636", Cmd.Run("solvesparsebicgs2(sparsecreate([4,1;1,3]),[1;2])"))
        Assert.Matches("0\.4074074\d*\s+0\.2962962\d*\s+0\.4814814", Cmd.Run("solvesparsebicgs2(sparsecreate([1,2,0;3,1,1;0,2,5]),[1;2;3])"))
    End Sub

    <Fact>
    Public Sub SparseGmresRestartTakesTheBestPointOfItsKrylovSpace()
        ' GMRES(2) from 0 on [[4,1,0],[2,5,1],[0,1,3]] x = [1;2;3]: one restart gives the x in
        ' span{b, A·b} with the least residual, (25293/148054, 11448/74027, 140489/148054)
        Cmd.Run("sgm=solvesparsegmres(sparsecreate([4,1,0;2,5,1;0,1,3]),[1;2;3],[0;0;0],2,1e-16,1)")
        Dim x = Cmd.Matrix("sgm")
        Assert.Equal(25293 / 148054, x(0, 0), 9) : Assert.Equal(11448 / 74027, x(1, 0), 9) : Assert.Equal(140489 / 148054, x(2, 0), 9)
    End Sub

    <Fact>
    Public Sub SparseSorSolvesARowWithoutADiagonal()
        ' row 2 has no diagonal: x = (-0.25, 0.5, 0.5)
        Cmd.Run("sso=solvesparsesor(sparsecreate([4,2,4;0,0,-2;-2,2,3]),[2;-1;3],[0;0;0],1000,1e-16,1)")
        Dim x = Cmd.Matrix("sso")
        Assert.Equal(-0.25, x(0, 0), 6) : Assert.Equal(0.5, x(1, 0), 6) : Assert.Equal(0.5, x(2, 0), 6)
    End Sub

    <Fact>
    Public Sub SparseRnsdSolvesANonSymmetricSystem()
        ' A·Aᵀ = 5·I, so one step along Aᵀr reaches x = (-0.6, 0.8)
        Cmd.Run("srn=solvesparsernsd(sparsecreate([1,2;-2,1]),[1;2])")
        Dim x = Cmd.Matrix("srn")
        Assert.Equal(-0.6, x(0, 0), 12) : Assert.Equal(0.8, x(1, 0), 12)
    End Sub

    <Fact>
    Public Sub SparseGpbicgCountsItsPasses()
        ' a 3x3 system needs more than the first pass; the answer is (0.22, 0.12, 0.96)
        Dim r = Cmd.Run("sgp=solvesparsegpbicg(sparsecreate([4,1,0;2,5,1;0,1,3]),[1;2;3],[0;0;0],100,1e-16,0,1)")
        Assert.Matches("迭代次数:[1-9] ", r)
        Dim x = Cmd.Matrix("sgp")
        Assert.Equal(0.22, x(0, 0), 12) : Assert.Equal(0.12, x(1, 0), 12) : Assert.Equal(0.96, x(2, 0), 12)
    End Sub

    <Fact>
    Public Sub KdTreeRadiusPointShorterThanTheTree()
        Cmd.Run("krt=kdtreecreate([0,0;1,1;2,0])")
        Assert.Contains("第2个参数有误", Cmd.Run("kdtreesearchradius(krt,[1],2)"))
    End Sub

    <Fact>
    Public Sub SymbolicVectorsAndMatrices()
        Cmd.Run("sv=symvectorcreate(""a"",""b"",""c"")")
        Assert.Contains("2.0000", Cmd.Run("symvectorfind(sv,""b"")"))
        Assert.Contains("3.0000", Cmd.Run("symvectorsize(sv)"))
        Assert.Matches("\{c\s+a\}", Cmd.Run("symvectorgetbyindex(sv,[3,1])"))
        Assert.Matches("\{a_x\s+b_x\s+c_x\}", Cmd.Run("symvectoradd(sv,""_x"")"))
        Cmd.Run("sd=symmatrixdiff(""x^3+2*x"",""x"")")
        Assert.Contains("= 3*x^2+2", Cmd.Run("symmatrixtostring(sd)"))
        Cmd.Run("st=symmatrixtaylor(""exp(x)"",""x"",0,3)")
        Assert.Contains("= x+0.5*x^2+0.166666666666667*x^3+1", Cmd.Run("symmatrixtostring(st)"))
        Assert.Contains("= x^{2}", Cmd.Run("symmatrixtolatex(""x^2"")"))
        Assert.Contains("第2个参数应为x,y或z", Cmd.Run("symmatrixaxisso3(""t"",""w"")"))
    End Sub

    <Fact>
    Public Sub SlamGeometry()
        ' (0,0),(1,0),(0,1) turned by 90 degrees and moved by (1,1)
        Cmd.Run("[rr,tt]=slam_rigidtransformation([0,0;1,0;0,1],[1,1;1,2;0,1])")
        Dim rot = Cmd.Matrix("rr"), t = Cmd.Matrix("tt")
        Assert.Equal(0, rot(0, 0), 9) : Assert.Equal(-1, rot(0, 1), 9) : Assert.Equal(1, rot(1, 0), 9) : Assert.Equal(0, rot(1, 1), 9)
        Assert.Equal(1, t(0, 0), 9) : Assert.Equal(1, t(1, 0), 9)
        ' the unit square onto the square of side 2: H = diag(2,2,1)
        Assert.Matches("2\.0+\s+0\.0+\s+0\.0+\s+0\.0+\s+2\.0+\s+0\.0+\s+0\.0+\s+0\.0+\s+1\.0+", Cmd.Run("slam_hmatrixbypoint([0,0;1,0;1,1;0,1],[0,0;2,0;2,2;0,2])"))
        Assert.Contains("第1个参数须为至少2行、2或3列的点矩阵", Cmd.Run("slam_rigidtransformation([0,0],[1,1])"))
    End Sub

    <Fact>
    Public Sub SylvesterAndLinearEquations()
        ' A X + X B = C with diagonal A, B: x_ij = c_ij / (a_i + b_j)
        Assert.Matches("1\.0+\s+1\.0+\s+1\.20+\s+2\.0+", Cmd.Run("solveequationbysylvester([1,0;0,2],[3,0;0,4],[4,5;6,12])"))
        Assert.Matches("0\.80+\s+1\.40+", Cmd.Run("solveequation([2,1;1,3],[3;5])"))
        Assert.Contains("第1、2个参数的行数不一致", Cmd.Run("solveequation([2,1;1,3],[3;5;1])"))
    End Sub

    <Fact>
    Public Sub FixedPointIterationOfASystem()
        ' x = (x + 2) / 2 and y = 3 from 0: y is settled after one pass, x only at 2
        Cmd.Run("si=solverootiteration(""(x+2)/2,3"",""x,y"",0)")
        Assert.Equal(2, Cmd.Matrix("si")(0, 0), 6) : Assert.Equal(3, Cmd.Matrix("si")(0, 1), 6)
    End Sub

    <Fact>
    Public Sub SortingAndStandardising()
        Dim r = Cmd.Run("[ss,si]=sort([3,1,2])")
        Assert.Matches("ss =\s+\[\s*1\.0+\s+2\.0+\s+3\.0+", r)
        Assert.Matches("si =\s+\[\s*2\.0+\s+3\.0+\s+1\.0+", r)
        Assert.Matches("3\.0+\s+2\.0+\s+1\.0+", Cmd.Run("sort([3,1,2],1)"))
        Assert.Matches("0\.60+\s+0\.80+", Cmd.Run("standardnorm([3,4])"))
        Assert.Matches("-1\.0+\s+0\.0+\s+1\.0+", Cmd.Run("standardscore([1,2,3])"))
        Assert.Matches("0\.0+\s+0\.50+\s+1\.0+", Cmd.Run("standardone([2,4,6])"))
        Assert.Contains("Sort只接受1-2个参数", Cmd.Run("sort([3,1,2],1,1)"))
    End Sub

    <Fact>
    Public Sub SavingDataAndPointClouds()
        Dim ply = Temp("points.ply"), txt = Temp("data.csv")
        Cmd.Run("sp3=[0,0,0;1,2.5,3]")
        Cmd.Run("savepointtoply(""" & ply & """,sp3,[255,0,0;0,255,0])")
        Dim lines = IO.File.ReadAllLines(ply)
        Assert.Contains("element vertex 2", lines)
        Assert.Contains("property uchar red", lines)
        Assert.Equal("1 2.5 3 0 255 0", lines.Last)
        Assert.Contains("已保存到", Cmd.Run("save(sp3,""" & txt & """)"))
        Dim saved = IO.File.ReadAllText(txt)
        IO.File.Delete(ply) : IO.File.Delete(txt)
        Assert.Contains("sp3, = [", saved) : Assert.Contains("2.5", saved)
        Assert.Contains("第2个参数必须是n*3的矩阵", Cmd.Run("savepointtoply(""" & ply & """,[1,2])"))
        Assert.False(IO.File.Exists(ply))
    End Sub

    <Fact>
    Public Sub ReadingBinaryDataSkipsTheFirstOfTwoSameNames()
        Dim bin = Temp("data.bin")
        Cmd.Run("savetobin(""" & bin & """,[1,2],[3,4],[5])")
        Cmd.Run("[sb,sb,rb]=readfrombin(""" & bin & """,[1,2,1,2,1,1])")
        IO.File.Delete(bin)
        Assert.Equal(New Double() {3, 4}, Cmd.Matrix("sb").Cast(Of Double).ToArray)
        Assert.Equal(5.0, Cmd.Matrix("rb")(0, 0))
    End Sub

    <Fact>
    Public Sub RunningFilesAndComObjects()
        ' CreateObject makes the class of that name; its methods run from the command line
        Cmd.Run("ht=objcreatecom(""System.Collections.Hashtable"")")
        Cmd.Run("runobjfunction(ht,""Add"",""k"",5)")
        Assert.Contains("1.0000", Cmd.Run("runobjfunction(ht,""ContainsKey"",""k"")"))
        Assert.Contains("= abc", Cmd.Run("runcomfunction(""System.Text.StringBuilder"",""Append"",""abc"")"))
        ' runfile starts an executable file as the system does
        Dim script = Temp("run.sh"), mark = Temp("ran.txt")
        IO.File.Delete(mark)
        IO.File.WriteAllText(script, "#!/bin/sh" & vbLf & "echo ran > '" & mark & "'" & vbLf)
        Diagnostics.Process.Start("chmod", "+x " & script).WaitForExit()
        Cmd.Run("runfile(""" & script & """)")
        Dim sw = Diagnostics.Stopwatch.StartNew
        While Not IO.File.Exists(mark) AndAlso sw.ElapsedMilliseconds < 30000
            Threading.Thread.Sleep(50)
        End While
        Assert.True(IO.File.Exists(mark))
        IO.File.Delete(mark) : IO.File.Delete(script)
        Assert.Contains("打开文件出错", Cmd.Run("runfile(""" & Temp("none.xyz") & """)"))
    End Sub

    <Fact>
    Public Sub EmailThroughLocalSmtp()
        Using smtp As New SmtpStandIn()
            Dim r = Cmd.Run("sendemail(""127.0.0.1"",""me@example.org"",""pw"",""you@example.org"",""Greeting"",""hello there"",""""," & smtp.Port & ","""",0)")
            Assert.Matches("ans =\s+\[\s*1\.0+", r)
            Dim mail = smtp.Received()
            Assert.Contains("RCPT TO:<you@example.org>", mail)
            Assert.Contains("Subject: Greeting", mail)
            Assert.Contains("hello there", mail)
        End Using
        Assert.Contains("发送失败", Cmd.Run("sendemail(""127.0.0.1"",""not-an-address"",""pw"",""you@example.org"",""x"")"))
    End Sub

    ''' <summary>A minimal SMTP peer on 127.0.0.1 for one message: it answers every step and keeps the dialogue.</summary>
    Private NotInheritable Class SmtpStandIn
        Implements IDisposable
        Private ReadOnly listener_ As New TcpListener(IPAddress.Loopback, 0)
        Private ReadOnly log_ As New Text.StringBuilder
        Private ReadOnly thread_ As Threading.Thread

        Public Sub New()
            listener_.Start()
            thread_ = New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
            thread_.Start()
        End Sub

        Public ReadOnly Property Port As Integer
            Get
                Return CType(listener_.LocalEndpoint, IPEndPoint).Port
            End Get
        End Property

        Private Sub Serve()
            Try
                Using c = listener_.AcceptTcpClient(), s = c.GetStream(), rd As New IO.StreamReader(s), wr As New IO.StreamWriter(s)
                    c.ReceiveTimeout = 5000
                    wr.AutoFlush = True : wr.NewLine = vbCrLf
                    wr.WriteLine("220 localhost")
                    Dim inData As Boolean = False
                    Do
                        Dim line = rd.ReadLine()
                        If line Is Nothing Then Exit Do
                        SyncLock log_ : log_.AppendLine(line) : End SyncLock
                        If inData Then
                            If line = "." Then inData = False : wr.WriteLine("250 queued")
                        ElseIf line.StartsWith("DATA") Then
                            inData = True : wr.WriteLine("354 go on")
                        ElseIf line.StartsWith("QUIT") Then
                            wr.WriteLine("221 bye") : Exit Do
                        Else
                            wr.WriteLine("250 OK")
                        End If
                    Loop
                End Using
            Catch ex As Exception
            End Try
        End Sub

        Public Function Received() As String
            thread_.Join(5000)
            SyncLock log_ : Return log_.ToString : End SyncLock
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            listener_.Stop()
        End Sub
    End Class
End Class
