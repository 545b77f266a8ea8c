Imports System.Numerics

''' <summary>
''' The commands that fill in a code template of Calculator\*.sym and compile it at run time
''' (fractals, GA/PSO searches, the travelling wave), the nlin commands whose variable names are
''' also matrix names, and dirichletbeta, typed into the command box. Expected values are worked
''' out independently (by hand or by a few lines of plain iteration here).
''' </summary>
Public Class TemplateCommandTests
    ''' <summary>Newton's steps on z^3-1 from z until a step is below tol: the step count and the last z.</summary>
    Private Shared Function NewtonCube(z As Complex, tol As Double, ByRef steps As Integer) As Complex
        steps = 0
        Do While steps < 50
            Dim y = z - (z * z * z - 1) / (3 * z * z)
            steps += 1
            Dim d = (y - z).Magnitude
            z = y
            If d < tol Then Exit Do
        Loop
        Return z
    End Function

    ''' <summary>Steps of z = z^2+c from 0 while |z| stays within r, at most n.</summary>
    Private Shared Function Escape(c As Complex, r As Double, n As Integer) As Integer
        Dim z As Complex = 0, k As Integer = 0
        Do While k < n AndAlso z.Magnitude <= r
            z = z * z + c : k += 1
        Loop
        Return k
    End Function

    <Fact>
    Public Sub NewtonAndSteffensenFractals()
        ' 3 by 3 grid over [-1,1]^2: rows run over the real part, columns over the imaginary part
        Cmd.Run("[fn1,fn2,fn3]=fractalnewton(""x^3-1"",-1,1,-1,1,3,3,50,1e-10)")
        Dim steps As Integer
        For Each p In {New Integer() {0, 0}, New Integer() {2, 1}, New Integer() {2, 2}}
            Dim z = NewtonCube(New Complex(-1 + p(0), -1 + p(1)), 0.0000000001, steps)
            Assert.Equal(CDbl(steps), Cmd.Matrix("fn1")(p(0), p(1)))
            Assert.Equal(z.Real, Cmd.Matrix("fn2")(p(0), p(1)), 9) : Assert.Equal(z.Imaginary, Cmd.Matrix("fn3")(p(0), p(1)), 9)
        Next
        Assert.Equal(-Math.Sqrt(3) / 2, Cmd.Matrix("fn3")(0, 0), 9)
        ' Steffensen on x^2-2 from 1, 1.5 and 2 on the real axis: every point ends at sqrt(2)
        Cmd.Run("[fs1,fs2]=fractalsteffensen(""x^2-2"",1,2,0,0,3,1,50,1e-12)")
        For i = 0 To 2
            Assert.Equal(Math.Sqrt(2), Cmd.Matrix("fs2")(i, 0), 10)
        Next
        Assert.Contains("第6个参数必须大于0", Cmd.Run("fractalnewton(""x^3-1"",-1,1,-1,1,0)"))
    End Sub

    <Fact>
    Public Sub MandelbrotFractals()
        ' real part -2..0.5 in 6 rows, imaginary part -1..1 in 5 columns, escape radius 2
        Cmd.Run("fm=fractalmandelbrot(""x*x+c"",-2,0.5,-1,1,6,5,50,2)")
        Dim m = Cmd.Matrix("fm")
        Assert.Equal(6, m.GetLength(0)) : Assert.Equal(5, m.GetLength(1))
        For i = 0 To 5
            For j = 0 To 4
                Assert.Equal(CDbl(Escape(New Complex(-2 + 0.5 * i, -1 + 0.5 * j), 2, 50)), m(i, j))
            Next
        Next
        Assert.Equal(5, m(5, 2)) : Assert.Equal(50, m(2, 2))
        ' four steps within radius 1: c = -1 and c = -0.5 stay, c = -2 and c = 0.5 leave
        Cmd.Run("fm2=fractalmandelbrot2(""x*x+c"",-2,0.5,0,0,6,1,4)")
        Assert.Equal({0.0, 0, 1, 1, 1, 0}, Cmd.Matrix("fm2").Cast(Of Double).ToArray)
        Assert.Contains("第10个参数必须为矩阵变量", Cmd.Run("fractalmandelbrot(""x*x+c"",-1,1,0,0,3,1,30,2,nomatrix)"))
    End Sub

    <Fact>
    Public Sub ConstrainedGAAndPSO()
        ' (x-1)^2+(y-2)^2 with x+y<1, x>0.5, penalty weight 1000: the corner (0.5, 0.5), f = 2.5,
        ' moved by the penalty to about (0.499, 0.5025), f = 2.4935, penalty 0.0033
        Cmd.Run("[gv,gx,gp]=nlinprogga(""(x-1)^2+(y-2)^2"",""x+y<1,x>0.5"",""x,y"",0,60,200)")
        Assert.Equal(2.4935, Cmd.Matrix("gv")(0, 0), 2)
        Assert.Equal(0.499, Cmd.Matrix("gx")(0, 0), 2) : Assert.Equal(0.5025, Cmd.Matrix("gx")(0, 1), 2)
        Assert.InRange(Cmd.Matrix("gp")(0, 0), 0.002, 0.005)
        ' PSO with its progress window (tenth argument), which closes when the search ends:
        ' (x-1)^2 with x>2 gives x = 1.999, f = 0.998
        Dim before = Application.OpenForms.Count
        Cmd.Run("[sv,sx]=nlinprogpso(""(x-1)^2"",""x>2"",""x"",0,20,60,10,-10,1e3,1)")
        Assert.Equal(before, Application.OpenForms.Count)
        Assert.Equal(1.999, Cmd.Matrix("sx")(0, 0), 3) : Assert.Equal(0.998, Cmd.Matrix("sv")(0, 0), 3)
        Assert.Contains("第2个参数有误", Cmd.Run("nlinprogga(""x^2"",""x>"",""x"")"))
        ' the first search with the names in capitals everywhere: the same point
        Cmd.Run("[gv2,gx2]=nlinprogga(""(X-1)^2+(Y-2)^2"",""X+Y<1,X>0.5"",""X,Y"",0,60,200)")
        Assert.Equal(2.4935, Cmd.Matrix("gv2")(0, 0), 2)
        Assert.Equal(0.499, Cmd.Matrix("gx2")(0, 0), 2) : Assert.Equal(0.5025, Cmd.Matrix("gx2")(0, 1), 2)
    End Sub

    <Fact>
    Public Sub ConstrainedGAWithXListedLast()
        ' the search above with the names given as y, x: the same point, y first
        Cmd.Run("[hv,hx]=nlinprogga(""(x-1)^2+(y-2)^2"",""x+y<1,x>0.5"",""y,x"",0,60,200)")
        Assert.Equal(2.4935, Cmd.Matrix("hv")(0, 0), 2)
        Assert.Equal(0.5025, Cmd.Matrix("hx")(0, 0), 2) : Assert.Equal(0.499, Cmd.Matrix("hx")(0, 1), 2)
    End Sub

    <Fact>
    Public Sub MixedIntegerGAAndPSO()
        ' (x-2.3)^2+(n-3.6)^2 with x+n<6, n an integer: n = 4, x = 2 (f = 0.25) beats n = 3,
        ' x = 2.3 (f = 0.36)
        For Each c In {"nlinprogintga", "nlinprogintpso"}
            Cmd.Run("[iv,ix,ib]=" & c & "(""(x-2.3)^2+(n-3.6)^2"",""x+n<6"",""x,n"",0,-10,10,[0,1],1000,40,100)")
            Assert.Equal(4, Cmd.Matrix("ix")(0, 1)) : Assert.Equal(2, Cmd.Matrix("ix")(0, 0), 2)
            Assert.Equal(0.25, Cmd.Matrix("iv")(0, 0), 2) : Assert.InRange(Cmd.Matrix("ib")(0, 0), 0, 0.000001)
        Next
        Assert.Contains("第2个参数表达式有误", Cmd.Run("nlinprogintga(""x^2"",""x>>"",""x"")"))
    End Sub

    <Fact>
    Public Sub ComplexFitGAAndPSO()
        ' y = a t + b with a = 1+2i, b = -1+0.5i at t = 1, 2, 3, i (columns: real, imaginary)
        Cmd.Run("pt=[1,0;2,0;3,0;0,1]")
        Cmd.Run("py=[0,2.5;1,4.5;2,6.5;-3,1.5]")
        For Each c In {"nlinfitpluralga", "nlinfitpluralpso"}
            Cmd.Run("[pa,pe]=" & c & "(""a*t+b"",""a,b"",""t"",py,pt,0,[-5,-5],[5,5],40,300,1e-12)")
            Dim a = Cmd.Matrix("pa")
            Assert.Equal(1, a(0, 0), 4) : Assert.Equal(2, a(0, 1), 4) : Assert.Equal(-1, a(1, 0), 4) : Assert.Equal(0.5, a(1, 1), 4)
            Assert.InRange(Cmd.Matrix("pe")(0, 0), 0, 0.00000001)
        Next
        Assert.Contains("第5个参数与第3个参数不对应", Cmd.Run("nlinfitpluralga(""a*t+b"",""a,b"",""t"",py,[1,0,2;2,0,3])"))
    End Sub

    <Fact>
    Public Sub TravellingWave()
        ' point 4, source at 0, speed 2 (arrives after 2), signal sin(pi x/2) for x in [0,3]
        Cmd.Run("wm=[0,10,20,50,-2]")
        Cmd.Run("wt=[0,1,2,3,4,5]")
        Cmd.Run("dw=dynamicwave1d(4,wt,wm,""sin(pi*x/2)"",2,0,0,4,0,3)")
        Dim expect() As Double = {0, 0, 0, 1, 0, -1}
        For k = 0 To 5
            Assert.Equal(expect(k), Cmd.Matrix("dw")(0, k), 9)
        Next
        ' a second source at 6 sending 1 leftwards at speed 1 adds 1 from time 2; the first
        ' (signal x) reaches the point from 2 on
        Cmd.Run("dw=dynamicwave1d(4,wt,wm,""x,1"",[2,1],[0,1],[0,6],4,0,10)")
        Assert.Equal({0.0, 0, 1, 2, 3, 4}, Cmd.Matrix("dw").Cast(Of Double).ToArray)
        Assert.Contains("第3个参数必须为1*5的矩阵变量", Cmd.Run("dynamicwave1d(4,wt,[1,2,3],""x"",2,0,0,4,0,3)"))
    End Sub

    <Fact>
    Public Sub NlinNamesThatAreMatrixNames()
        ' the data column and a parameter share their names with matrices: least squares line
        ' through (1,3.1)..(5,11.1) is 1.99 x + 1.05
        Cmd.Run("x=[1;2;3;4;5]")
        Cmd.Run("y=[3.1;4.9;7.2;8.8;11.1]")
        Cmd.Run("a=[7,8]")
        Cmd.Run("nf=nlinfitpso(""a*x+b"",""a,b"",""x"",y,x)")
        Assert.Equal(1.99, Cmd.Matrix("nf")(0, 0), 4) : Assert.Equal(1.05, Cmd.Matrix("nf")(0, 1), 4)
        Cmd.Run("ng=nlinfitga(""a*x+b"",""a,b"",""x"",y,x)")
        ' the genetic search is random: near the line, not on it
        Assert.InRange(Cmd.Matrix("ng")(0, 0), 1.89, 2.09) : Assert.InRange(Cmd.Matrix("ng")(0, 1), 0.75, 1.35)
        ' one unknown and no start value: a random start, and the lower bound -10000 still holds
        Cmd.Run("ns=nlinsolvega(""u+3"",""u"")")
        Assert.Equal(-3, Cmd.Matrix("ns")(0, 0), 3)
        ' unknowns given as y, x: the x of the x(0) put in for y stays as it is
        Cmd.Run("nt=nlinsolvega(""x-2,y+x-5"",""y,x"")")
        Assert.InRange(Cmd.Matrix("nt")(0, 0), 2.9, 3.1) : Assert.InRange(Cmd.Matrix("nt")(0, 1), 1.9, 2.1)
        Cmd.Run("nu=nlinfitga(""x*t+y"",""y,x"",""t"",y,x)")
        Assert.InRange(Cmd.Matrix("nu")(0, 0), 0.75, 1.35) : Assert.InRange(Cmd.Matrix("nu")(0, 1), 1.89, 2.09)
        Assert.Contains("nlinFitPSO函数只接受5-16个参数", Cmd.Run("nlinfitpso(""a*x+b"",""a,b"",""x"",y)"))
    End Sub

    <Fact>
    Public Sub DirichletBeta()
        ' beta(2) is Catalan's constant, beta(1) = pi/4
        Assert.Contains("0.91596559417", Cmd.Run("dirichletbeta(2)"))
        Assert.Contains("0.78539816339", Cmd.Run("dirichletbeta(1)"))
        Assert.Contains("DirichletBeta只接受1个参数.", Cmd.Run("dirichletbeta(1,2)"))
    End Sub
End Class
