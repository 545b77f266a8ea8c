Imports System.Reflection

''' <summary>
''' The command window: each test types a command into the command box (RichTextBox_math1) of the
''' main window as ProgramStartup opens it, presses Enter through the box's KeyDown handler as the
''' program does, and reads the answer the program shows.
''' </summary>
<Collection("MainWindow")>
Public Class CommandLineTests
    Implements IDisposable

    Private ReadOnly f_ As Global.plugin.FormNumber
    Private ReadOnly box_ As RichTextBox
    Private ReadOnly express_ As RichTextBox

    Public Sub New()
        f_ = New Global.plugin.FormNumber
        f_.Show()
        Application.DoEvents()
        box_ = CType(f_.Controls.Find("RichTextBox_math1", True).Single, RichTextBox)
        express_ = CType(f_.Controls.Find("RichTextBox_express", True).Single, RichTextBox)
        box_.Clear()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        f_.Close()
        f_.Dispose()
    End Sub

    ''' <summary>Types line into the command box and presses Enter; returns what the program wrote after it.</summary>
    Private Function Enter(line As String) As String
        box_.SelectionStart = box_.TextLength
        box_.AppendText(line)
        Dim before As Integer = box_.TextLength
        Dim kd As MethodInfo = GetType(Global.plugin.FormNumber).GetMethod("RichTextBox_math1_KeyDown", BindingFlags.Instance Or BindingFlags.NonPublic)
        kd.Invoke(f_, New Object() {box_, New KeyEventArgs(Keys.Enter)})
        Application.DoEvents()
        Return box_.Text.Substring(before)
    End Function

    Private Shared Function Nums(s As String) As Double()
        Return System.Text.RegularExpressions.Regex.Matches(s, "-?\d+(\.\d+)?(E[+-]\d+)?").Cast(Of System.Text.RegularExpressions.Match) _
            .Select(Function(m) Double.Parse(m.Value, Globalization.CultureInfo.InvariantCulture)).ToArray
    End Function

    <Fact>
    Public Sub ArithmeticExpression()
        Dim r As String = Enter("3+4*2-6/3")
        Assert.Contains("ans =", r)
        Assert.Equal(9.0, Nums(r).Last)
        ' a negative base with an even numerator over an odd denominator has a real root
        Assert.Equal(4.0, Nums(Enter("pow(-8,2/3)")).Last, 12)
    End Sub

    <Fact>
    Public Sub AssignAndReuseVariable()
        Enter("x=2.5")
        Dim r As String = Enter("y=x^2+1")
        Assert.Contains("y =", r)
        Assert.Equal(7.25, Nums(r).Last)
        Assert.Equal(7.25, f_.Math1(f_.GetMathIndex("y")).K1(0, 0))
        ' several statements on one line; the ones ending in ";" show nothing
        Dim r2 As String = Enter("p1=3; p2=p1*2")
        Assert.DoesNotContain("p1 =", r2)
        Assert.Equal(6.0, Nums(r2).Last)
    End Sub

    <Fact>
    Public Sub MatrixAnswerReplacesSymbolicAns()
        ' nlinfitpso looks up its left-out start values as an empty name
        Enter("x=[1;2;3]") : Enter("y=[2;4;6]")
        Enter("nlinfitpso(""a*x"",""a"",""x"",y,x)")
        Enter("bgadd(2,3)")
        Enter("[1,2]*2")
        Assert.Equal(New Double(,) {{2, 4}}, f_.Math1(f_.GetMathIndex("ans")).K1)
    End Sub

    <Fact>
    Public Sub ReplacingAfterClearAll()
        ' a clear before each case: a symbol left from the other would let the one-entry rule pass
        f_.清空全部变量ToolStripMenuItem.PerformClick() : Enter("bgadd(2,3)") : Enter("[1,2]*2")
        Assert.Equal(New Double() {2, 4}, Nums(Enter("ans")))
        f_.清空全部变量ToolStripMenuItem.PerformClick() : Enter("t6=""abc""") : Enter("t6=[1,2]")
        Assert.DoesNotContain("bc", Enter("symmid(t6,2)"))
        Assert.DoesNotContain(" = Nothing", Enter("disp(all)"))
    End Sub

    <Fact>
    Public Sub CommandAfterShowAllVariablesRuns()
        ' 显示全部变量 ends its list's last line, so the next command is not read together with it
        Enter("q7=[1,2;3,4]")
        f_.显示全部变量ToolStripMenuItem2.PerformClick()
        Assert.Equal(New Double() {2, 4, 6, 8}, Nums(Enter("q7*2")))
    End Sub

    <Fact>
    Public Sub MatrixAddMultiplyTranspose()
        Dim r As String = Enter("a=[1,2;3,4]")
        Assert.Equal(New Double() {1, 2, 3, 4}, Nums(r))
        Assert.Equal(New Double() {7, 10, 15, 22}, Nums(Enter("a*a")))
        Assert.Equal(New Double() {2, 4, 6, 8}, Nums(Enter("a+a")))
        Assert.Equal(New Double() {1, 3, 2, 4}, Nums(Enter("b=a'")))
    End Sub

    <Fact>
    Public Sub EmptyIndexTakesWholeRowOrColumn()
        Enter("v=[1,2,3;4,5,6]")
        Assert.Equal(New Double() {4, 5, 6}, Nums(Enter("v(2,)")))
        Assert.Equal(New Double() {2, 5}, Nums(Enter("c=v(,2)")))
        Assert.Equal(2, f_.Math1(f_.GetMathIndex("c")).K1.GetLength(0))
    End Sub

    <Fact>
    Public Sub SymExpressionIsOkRejectsEmptyArgument()
        Assert.Equal(New Double() {1, 0, 0, 0, 0, 0}, Nums(Enter("symexpressionisok(""sin(x)"",""sin(x,)"",""max(x,)"",""f(,)"",""x+"",""sin(x"")")))
    End Sub

    <Fact>
    Public Sub CommandAfterClickCodeRuns()
        Enter("f=objcreate(0)")
        Enter("b=objcreate(7)")
        Enter("c=""z=4""")
        Enter("setobjclickevent(b,c)")
        GetType(Global.plugin.FormNumber).GetMethod("ObjClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f_, {f_.ObjVar_(f_.GetObjIndex("b")).Value, EventArgs.Empty})
        Assert.Equal(5.0, Nums(Enter("z+1")).Last)
    End Sub

    <Fact>
    Public Sub MatrixInverseDeterminantEigenvalues()
        Enter("a=[4,1;2,3]")
        Dim inv() As Double = Nums(Enter("inv(a)"))
        Assert.Equal(0.3, inv(0), 12)
        Assert.Equal(-0.1, inv(1), 12)
        Assert.Equal(10.0, Nums(Enter("det(a)")).Last, 12)
        Dim ev(,) As Double = Nothing
        Assert.True(f_.Run_Function.Math_Matrix_EigenValue(f_.Math1(f_.GetMathIndex("a")).K1, 2, 100, 10, ev, True))
        Dim vals As Double() = {ev(0, 0), ev(1, 0)}
        Array.Sort(vals)
        Assert.Equal(New Double() {2, 5}, vals)
    End Sub

    <Fact>
    Public Sub MatrixDecompositionWithSeveralOutputs()
        Enter("a=[1,2;3,4]")
        Dim r As String = Enter("[l,u]=lu(a)")
        Assert.Contains("l =", r)
        Assert.Contains("u =", r)
        Assert.Equal(New Double() {1, 0, 3, 1, 1, 2, 0, -2}, Nums(r))
    End Sub

    <Fact>
    Public Sub ComplexNumbersInTheExpressionBox()
        express_.Text = "z=(1+2i)*(3-i)"
        express_.SelectionStart = express_.TextLength
        f_.RichTextBox_express_KeyDown(express_, New KeyEventArgs(Keys.Enter))
        Assert.Contains("z = 5 + 5i", express_.Text)
    End Sub

    <Fact>
    Public Sub HighPrecisionNumbers()
        Assert.Contains("ans = 1219326311370217952237463801111263526900", Enter("bgmul(12345678901234567890,98765432109876543210)"))
        Assert.Contains("3.14159265358979323846264338328", Enter("bgconstantpi(29)"))
        Assert.Contains("0.142857142857142857142857142857", Enter("bgdiv(1,7,30)"))
        Assert.Equal("0.33333333333333333333", f_.Run_Function.BigNumberRun("1", "3", 20, 4))
    End Sub

    <Fact>
    Public Sub ShowVariableAndUnknownCommand()
        Enter("v=[5 6 7]")
        Assert.Equal(New Double() {5, 6, 7}, Nums(Enter("v")))
        Assert.Contains("错误的命令:nosuchcommand", Enter("nosuchcommand(1)"))
        Assert.Contains("变量无法识别", Enter("q+1"))
    End Sub

    <Fact>
    Public Sub CommandFileRunsLineByLine()
        f_.RunProgromCode("p=[1,2]" & vbCrLf & "// a comment" & vbCrLf & "q=p*2;" & vbCrLf & "q", Nothing)
        Assert.Equal(New Double() {2, 4}, f_.Math1(f_.GetMathIndex("q")).K1.Cast(Of Double).ToArray)
    End Sub

    <Fact>
    Public Sub SystemVariablesSavedAndReadBack()
        Enter("m=[1,2;3,4]")
        Enter("t=""text""")
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "sk_vars_" & Guid.NewGuid.ToString("N") & ".txt")
        Dim mi As Integer = f_.GetMathIndex("m")
        Assert.True(f_.Run_Function.Txt_Write(file, Nothing, New Integer() {mi}, Nothing))
        Enter("m=0")
        f_.Run_Function.Txt_Read(file)
        Assert.Equal(New Double() {1, 2, 3, 4}, f_.Math1(f_.GetMathIndex("m")).K1.Cast(Of Double).ToArray)
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub CommandHistoryKeepsTypedLines()
        Enter("h1=1")
        Enter("h2=[2,3]")
        Dim cl As Object = GetType(Global.plugin.FormNumber).GetField("CommandLine", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f_)
        Dim lines As List(Of String) = CType(cl, List(Of String))
        Assert.Equal("h2=[2,3]", lines.Last)
        Assert.Equal("h1=1", lines(lines.Count - 2))
    End Sub

    <Fact>
    Public Sub CommandHistoryComesBackAfterARestart()
        ' a start without the ini's history setting (the first one, or one after the program was killed)
        IO.File.Delete(f_.ApplicationDirectoryName & "Calculator.ini")
        Dim kd As MethodInfo = GetType(Global.plugin.FormNumber).GetMethod("RichTextBox_math1_KeyDown", BindingFlags.Instance Or BindingFlags.NonPublic)
        Using a As New Global.plugin.FormNumber, b As New Global.plugin.FormNumber
            a.Show()
            Dim box As RichTextBox = CType(a.Controls.Find("RichTextBox_math1", True).Single, RichTextBox)
            For Each line As String In {"m7=[2,5;1,4]", "q=m7*2"}
                box.SelectionStart = box.TextLength
                box.AppendText(line)
                kd.Invoke(a, New Object() {box, New KeyEventArgs(Keys.Enter)})
            Next
            b.Show()
            Dim lines As List(Of String) = CType(GetType(Global.plugin.FormNumber).GetField("CommandLine", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(b), List(Of String))
            Assert.Equal(lines.LastIndexOf("m7=[2,5;1,4]") + 1, lines.LastIndexOf("q=m7*2"))
        End Using
    End Sub

    <Fact>
    Public Sub EditMenuClearsTheBox()
        Enter("w=1")
        GetType(Global.plugin.FormNumber).GetMethod("清空ToolStripMenuItem10_Click", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f_, New Object() {Nothing, EventArgs.Empty})
        Assert.Equal("", box_.Text)
    End Sub

    <Fact>
    Public Sub SymbolicDerivative()
        Assert.Equal("2*x", f_.Run_Function.Diff("x^2", "x", True))
        Assert.Equal("2*cos(x)", f_.Run_Function.Diff("sin(x)*2", "x", True))
    End Sub
    <Fact>
    Public Sub CommandHelpShowsTheNote()
        f_.ShowCommandHelp("inv", True)
        Assert.Contains("Inv(...)", box_.Text)
        Assert.Contains("禁用的变量名称:inv", Enter("inv=3"))
    End Sub
End Class
