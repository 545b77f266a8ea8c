''' <summary>
''' Commands typed at the command line, one per job, through the program's own parser and the
''' native MathLib stand-in.
''' </summary>
Public Class CommandTests
    <Fact>
    Public Sub UnknownVariableIsReported()
        Assert.Contains("变量无法识别", Cmd.Run("qq7*2"))
    End Sub

    <Theory>
    <InlineData("gamma(5)", "24.0000")>
    <InlineData("erf(0.5)", "0.52049987")>
    <InlineData("asinh(1)", "0.88137358")>
    <InlineData("expsign(1)", "1.71828182")>
    <InlineData("hypergeometric1f1(1,2,0.5)", "1.29744254")>
    <InlineData("hypergeometric_mfn([-1,2,3],[4,5],[1,2])", "0.40000000")>
    <InlineData("lngamma(10)", "12.8018274")>
    <InlineData("normaldf(0)", "0.5000")>
    <InlineData("polylegendre(3,0.5)", "-0.4375")>
    <InlineData("sphericalbessely(1,2)", "-0.35061200")>
    <InlineData("whittakerm(1,0.5,2)", "0.73575888")>
    <InlineData("jacobitheta2(0.5,0.1)", "2.09843654")>
    Public Sub SpecialFunctions(line As String, expected As String)
        Assert.Contains(expected, Cmd.Run(line))
    End Sub

    <Fact>
    Public Sub BigIntegersAndFractions()
        Assert.Contains("123456789123456790", Cmd.Run("bgadd(123456789123456789,1)"))
        Assert.Contains("= 6", Cmd.Run("fractiongcd(12,18)"))
    End Sub

    <Fact>
    Public Sub DataStatistics()
        Assert.Contains("0.66136223", Cmd.Run("dataskewness([1,2,3,10])"))
        Assert.Contains("4.0000", Cmd.Run("datamean([1,2,3,10])"))
        Assert.Contains("2.5000", Cmd.Run("datamedian([1,2,3,10])"))
        ' n·p whole: the mean of the two values about it; else the value above it
        Assert.Contains("5.5000", Cmd.Run("dataquan([1,2,3,4,5,6,7,8,9,10])"))
        Assert.Contains("3.0000", Cmd.Run("dataquan(0.25,[1,2,3,4,5,6,7,8,9,10])"))
    End Sub

    <Fact>
    Public Sub FourierTransform()
        Dim r = Cmd.Run("fft([1;2;3;4])")
        Assert.Contains("10.0000", r) : Assert.Contains("-2.0000", r)
    End Sub

    <Fact>
    Public Sub LinearProgramOfTwoVariables()
        Assert.Contains("12.0000", Cmd.Run("lineprog(""3*x+2*y"",""x+y<4,x+3*y<6"",""x,y"")"))
    End Sub

    <Fact>
    Public Sub SingularValuesAndConvexHull()
        Cmd.Run("a=[1,2;3,4]")
        Dim r = Cmd.Run("svdvalue(a)")
        Assert.Contains("5.46498570", r) : Assert.Contains("0.36596619", r)
        Dim h = Cmd.Run("geoconvexhull([0,0;1,0;0,1;1,1;0.5,0.5])")
        Assert.DoesNotContain("0.5000", h)
    End Sub

    <Fact>
    Public Sub MatrixBuilders()
        Cmd.Run("a=[1,2;3,4]")
        Assert.Contains("0.7500", Cmd.Run("linespace(0,1,5)"))
        Dim r = Cmd.Run("getrow(a,1)")
        Assert.Contains("2.0000", r) : Assert.DoesNotContain("3.0000", r)
        Assert.Contains("4.0000", Cmd.Run("max(a)"))
    End Sub

    <Fact>
    Public Sub QuaternionAndBitCommands()
        Assert.Contains("5.0000", Cmd.Run("quaternionabs([1,2,2,4])"))
        Assert.Contains("1.0000", Cmd.Run("xor(1,0)"))
    End Sub

    <Fact>
    Public Sub SymbolicValueCompiledAtRunTime()
        Assert.Contains("5.0000", Cmd.Run("symvalue(""x^2+1"",2)"))
        ' past 80 characters the compiled line is continued between names, not inside one
        Assert.Contains("40.000", Cmd.Run("symvalue(""" & String.Join("+", Enumerable.Repeat("x", 20)) & """,2)"))
    End Sub

    <Fact>
    Public Sub HelpPageOfACommand()
        Cmd.Run("help(eig)")
        Dim h = Application.OpenForms.OfType(Of Global.plugin.FormHelp).Last
        Try
            Assert.Equal("矩阵运算\eig", h.TreeView_Contents.SelectedNode.ToolTipText)
            Assert.True(h.ListView_Index.Items.Count > 1000)
            Assert.Contains("Eig(...)", h.SplitContainer1.Panel2.Controls.OfType(Of RichTextBox).First.Text)
        Finally
            h.Close()
        End Try
    End Sub

    <Fact>
    Public Sub HelpPageOfABuiltin()
        Cmd.Run("help(trace)")
        Dim h = Application.OpenForms.OfType(Of Global.plugin.FormHelp).Last
        Try
            Assert.StartsWith("Trace(A)", h.SplitContainer1.Panel2.Controls.OfType(Of RichTextBox).First.Text)
        Finally
            h.Close()
        End Try
    End Sub

    <Theory>
    <InlineData("plot")>
    <InlineData("save")>
    Public Sub HelpPageOfACommandWithoutUsageMessage(name As String)
        Cmd.Run("help(" & name & ")")
        Dim h = Application.OpenForms.OfType(Of Global.plugin.FormHelp).Last
        Try
            Assert.Equal("矩阵运算\" & name, h.TreeView_Contents.SelectedNode.ToolTipText)
            Assert.StartsWith(name & "(", h.SplitContainer1.Panel2.Controls.OfType(Of RichTextBox).First.Text, StringComparison.OrdinalIgnoreCase)
        Finally
            h.Close()
        End Try
    End Sub

    <Fact>
    Public Sub HelpBackThenForward()
        Cmd.Run("help(sum)")
        Dim h = Application.OpenForms.OfType(Of Global.plugin.FormHelp).Last
        Dim page = Function() h.SplitContainer1.Panel2.Controls.OfType(Of RichTextBox).First.Text
        Try
            h.TreeView_Contents.SelectedNode = h.TreeView_Contents.SelectedNode.Parent.Nodes.Cast(Of TreeNode).First(Function(t) t.Text = "mean")
            h.Button_Up.PerformClick()
            Assert.StartsWith("Sum(", page())
            h.Button_Down.PerformClick()
            Assert.StartsWith("Mean(", page())
        Finally
            h.Close()
        End Try
    End Sub

    <Fact>
    Public Sub CommandHelpFromTheExpressionBox()
        Dim f = Cmd.Main()
        f.ShowCommandHelp("sqrt", False)
        Assert.Contains("Sqrt(z)", f.RichTextBox_express.Text)
        Assert.DoesNotContain("Sqrt(z)", f.RichTextBox_math1.Text)
    End Sub

    <Fact>
    Public Sub SaveWritesTheSelectionOrAll()
        Dim f = Cmd.Main()
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "i23-save.txt")
        Dim bf = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        ' Answers the save dialog with path, as a user types it and clicks 保存.
        Dim save = Function(d As Form) As Boolean
                       Dim fd = d.GetType.GetField("owner", bf)
                       If fd Is Nothing OrElse Not TypeOf fd.GetValue(d) Is FileDialog Then Return False
                       CType(GetType(FileDialog).GetField("fileNameComboBox", bf).GetValue(fd.GetValue(d)), ComboBox).Text = path
                       CType(GetType(FileDialog).GetField("openSaveButton", bf).GetValue(fd.GetValue(d)), Button).PerformClick()
                       Return True
                   End Function
        IO.File.Delete(path)
        f.RichTextBox_math1.Text = "a=1" & vbLf & "b=2"
        f.RichTextBox_math1.Select(4, 3)
        Using New Dialogs(save)
            f.ToolStripMenuItem19.PerformClick()
        End Using
        Assert.Equal("b=2", IO.File.ReadAllText(path))
        IO.File.Delete(path)
        f.RichTextBox_math1.Select(0, 0)
        Using New Dialogs(save)
            f.ToolStripMenuItem19.PerformClick()
        End Using
        Assert.Equal("a=1" & vbLf & "b=2", IO.File.ReadAllText(path))
        f.RichTextBox_math1.Clear()
    End Sub

    <Fact>
    Public Sub TempFileCountReadBackAfterARestart()
        Dim f As New Global.plugin.FormNumber
        f.Show()
        f.TempFileNumber = 20
        f.Close()
        f = New Global.plugin.FormNumber
        f.Show()
        Assert.Equal(20, f.TempFileNumber)
        f.TempFileNumber = 128
        f.Close()
    End Sub

    <Fact>
    Public Sub NoteBackgroundReadBackAfterARestart()
        Dim f As New Global.plugin.FormNumber
        f.Show()
        Dim given = f.RichTextBox_Note.BackColor
        f.RichTextBox_Note.BackColor = Color.Yellow
        f.Close()
        f = New Global.plugin.FormNumber
        f.Show()
        Assert.Equal(Color.Yellow.ToArgb, f.RichTextBox_Note.BackColor.ToArgb)
        f.RichTextBox_Note.BackColor = given
        f.Close()
    End Sub

    <Fact>
    Public Sub ElementOfASymbolicMatrix()
        Dim f = Cmd.Main()
        Cmd.Run("so=symmatrixaxisso3(""t"",""x"")")
        ' so(2,3): the element lookup that 命令2补充 falls back on when no command takes the name
        Assert.Contains("sel = <ClassSymMatrix>", Cmd.Run("sel=so(2,3)"))
        f.RichTextBox_math1.Clear()
        Assert.Contains("ans = -sin(t)", Cmd.Run("symmatrixtostring(sel)"))
        f.RichTextBox_math1.Clear()
    End Sub

    <Fact>
    Public Sub IntegralShownUnderTheGivenName()
        Dim f = Cmd.Main()
        Cmd.Run("ix=[0,1,2]") : Cmd.Run("iy=[0,2,2]")
        Dim integral = GetType(Global.plugin.FormNumber).GetMethod("IntegralData", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        ' trapezoids (0+2)/2 and (2+2)/2: 1, then 3 in all
        integral.Invoke(f, New Object() {"ix", "iy", "", "ia", False})
        Assert.Equal(3, Cmd.Matrix("ia")(0, 0))
        integral.Invoke(f, New Object() {"ix", "iy", "", "ib", True})
        Assert.Equal({0.0, 1, 3}, Cmd.Matrix("ib").Cast(Of Double).ToArray)
        Assert.Equal({0.0, 2, 2}, Cmd.Matrix("iy").Cast(Of Double).ToArray)
        f.RichTextBox_math1.Clear()
    End Sub
End Class
