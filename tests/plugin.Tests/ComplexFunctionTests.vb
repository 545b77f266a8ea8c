Imports System.Globalization
Imports System.Text.RegularExpressions

''' <summary>
''' The functions of complex arguments of the main window (Run_a .. Run_s):
''' each test types an expression into the expression box (算式解析) of the main window as
''' ProgramStartup opens it, presses Enter through the box's KeyDown handler, and reads the answer.
''' Expected values from mpmath.
''' </summary>
<Collection("MainWindow")>
Public Class ComplexFunctionTests
    Implements IDisposable

    Private ReadOnly f_ As Global.plugin.FormNumber

    Public Sub New()
        f_ = New Global.plugin.FormNumber
        f_.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        f_.Close()
        f_.Dispose()
    End Sub

    ''' <summary>Types line into the expression box and presses Enter; returns what the program wrote after it.</summary>
    Private Function Express(line As String) As String
        Dim box = f_.RichTextBox_express
        box.AppendText(vbCrLf & line)
        Dim before As Integer = box.TextLength
        box.SelectionStart = box.TextLength
        f_.RichTextBox_express_KeyDown(box, New KeyEventArgs(Keys.Enter))
        Application.DoEvents()
        Return box.Text.Substring(before).Trim
    End Function

    ''' <summary>The answer "ans = a ± bi" of line, checked against re + im·i to 1e-9.</summary>
    Private Sub AssertValue(line As String, re As Double, Optional im As Double = 0)
        Dim r As String = Express(line)
        Dim m As Match = Regex.Match(r, "^ans = (-?[\d.E+-]+?)(?: ([+-]) ([\d.E+-]+)i)?$")
        Assert.True(m.Success, line & ": " & r)
        Assert.Equal(re, Double.Parse(m.Groups(1).Value, CultureInfo.InvariantCulture), 9)
        Dim i As Double = If(m.Groups(3).Success, Double.Parse(m.Groups(3).Value, CultureInfo.InvariantCulture), 0)
        Assert.Equal(im, If(m.Groups(2).Value = "-", -i, i), 9)
    End Sub

    <Fact>
    Public Sub RunA_AddAndItsCountMessage()
        AssertValue("add(1+2i,3-i)", 4, 1)
        ' the routine's own message shows where the expression was typed, not in the hidden command box
        Dim r As String = Express("add(1)")
        Assert.Contains("Add只接收2个参数", r)
        Assert.DoesNotContain("Add只接收2个参数", f_.RichTextBox_math1.Text)
    End Sub

    <Fact>
    Public Sub ArgOfANegativeRealIsPi()
        AssertValue("arg(-1)", Math.PI)
    End Sub

    <Fact>
    Public Sub UnknownNameFromNtoZ()
        Assert.Contains("无法识别的函数:xyz", Express("xyz(1)"))
    End Sub

    <Fact>
    Public Sub RunB_BesselJOrderZero()
        AssertValue("besselj(0,1)", 0.765197686557967)
    End Sub

    <Fact>
    Public Sub RunH_Hankel1IntegerOrder()
        AssertValue("hankel1(1,2)", 0.576724807756873, -0.107032431540938)
    End Sub

    <Fact>
    Public Sub RunH_HyperFactorialOfABadOrHugeArgument()
        AssertValue("hyperfactorial(3)", 108)
        Assert.Equal("ans = inf", Express("hyperfactorial(3e9)"))
        ' a NaN argument comes back bad, shown as any NaN answer is
        Assert.Equal("计算出现非数字的情况,请注意检查表达式是否出现除0的情形", Express("hyperfactorial(0/0)"))
    End Sub

    <Fact>
    Public Sub RunJ_JacobiSn()
        AssertValue("jacobisn(0.5,0.3)", 0.474215622711821)
    End Sub

    <Fact>
    Public Sub RunL_LogarithmicIntegral()
        AssertValue("li(2)", 1.04516378011749)
        AssertValue("li(0)", 0)
    End Sub

    <Fact>
    Public Sub RunL_LogGammaLeftOfZero()
        ' z + 5.5 = 0 took the log of 0; below Re z = 0 the series alone is off
        AssertValue("lngamma(-5.5)", -4.51783217400774)
        AssertValue("lngamma(-4.5)", -2.81308408176932, Math.PI)
    End Sub

    <Fact>
    Public Sub RunH_HypergeometricMPolynomialWithComplexB()
        AssertValue("hypergeometricm(-2,1+i,0.5)", 0.525, 0.425)
    End Sub

    <Fact>
    Public Sub RunR_RiemannSiegelThetaPastPi()
        AssertValue("riemannsiegeltheta(20)", 1.18689480844448)
    End Sub

    <Fact>
    Public Sub RunP_Polylogarithm()
        AssertValue("polylogarithmli(2,0.5)", 0.582240526465012)
        AssertValue("polylogarithmli(2,0)", 0)
    End Sub

    <Fact>
    Public Sub RunH_HurwitzZetaBelowReS2()
        AssertValue("hurwitzzeta(0.5+i,2.5)", -1.17300558748163, -0.514948309516485)
        AssertValue("hurwitzzeta(1.5,2)", 1.61237534868549)
        AssertValue("hurwitzzeta(0.3,1-0.5i)", -0.967421181440952, 0.571128230833742)
        Assert.Equal("表达式有误!", Express("hurwitzzeta(1.5,i)"))
    End Sub
End Class
