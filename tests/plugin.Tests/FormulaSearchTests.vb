Imports System.Text.RegularExpressions

''' <summary>
''' The 公式搜索 window (FormES) as the toolbar opens it. Its search runs on worker threads and ends
''' with a message box on its display thread; each test waits for that box (Dialogs closes it too)
''' at most 30 s, so no search outlives its test.
''' </summary>
Public Class FormulaSearchTests
    Private Shared ReadOnly Xs As Double() = {1, 2, 3, 4, 5, 6, 7, 8}

    ''' <summary>Opens the window from the toolbar and picks the x and y matrices.</summary>
    Private Shared Function Open(x As String, y As String) As Global.plugin.FormES
        Dim f = Cmd.Open(Of Global.plugin.FormES)(Cmd.Main().ToolStripButton3)
        f.ComboBox_x.Text = x
        f.ComboBox_y.Text = y
        Return f
    End Function

    ''' <summary>Pumps the window's messages until a box has shown text and every box is closed (the display thread's too), at most 30 s.</summary>
    Private Shared Sub WaitFor(d As Dialogs, text As String)
        Dim sw = Diagnostics.Stopwatch.StartNew
        While (Not d.Texts.Any(Function(t) t.EndsWith(text)) OrElse Application.OpenForms.Cast(Of Form).Any(Function(f) f.Modal)) AndAlso sw.ElapsedMilliseconds < 30000
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        Assert.Contains(d.Texts, Function(t) t.EndsWith(text))
        Assert.DoesNotContain(Application.OpenForms.Cast(Of Form), Function(f) f.Modal)
    End Sub

    <Fact>
    Public Sub SearchFindsFormulaWithError()
        ' y = 2x + 3 ln x on x = 1..8 (short lines: the command box must not wrap them).
        Cmd.Run("esx=[1;2;3;4;5;6;7;8]")
        Cmd.Run("esy=2*esx+3*log(esx)")
        Cmd.Run("esz=[1;2;3]")
        Using d As New Dialogs
            Dim bad = Open("esz", "esy")
            bad.Button_Search.PerformClick()
            WaitFor(d, "自变量x与因变量y的行数不一致")
            bad.Close()
            Dim f = Open("esx", "esy")
            f.Button_Search.PerformClick()
            WaitFor(d, "计算终止!")
            ' The best row: its squared error, and the shown formula with the x and log(x) columns.
            Assert.True(f.ListView_result.Items.Count > 0)
            Assert.True(Double.Parse(f.ListView_result.Items(0).SubItems(2).Text) < 0.000000000001)
            Dim res = f.RichTextBox_res.Text
            Assert.Equal(2, Double.Parse(Regex.Match(res, "([-+\d.E]+) \* x1\b").Groups(1).Value), 6)
            Assert.Equal(3, Double.Parse(Regex.Match(res, "([-+\d.E]+) \* log\(x1\)").Groups(1).Value), 6)
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub StopEndsSearch()
        ' 400 rows, every function, explicit and implicit, 2 to 60 terms: minutes of work unless stopped.
        Cmd.Run("esbx=rand(400,1)")
        Cmd.Run("esby=sin(esbx*3)+esbx")
        Using d As New Dialogs
            Dim f = Open("esbx", "esby")
            f.全选ToolStripMenuItem1.PerformClick()
            f.CheckBox_Implicit.Checked = True
            f.NumericUpDown_end.Value = 60
            Dim sw = Diagnostics.Stopwatch.StartNew
            f.Button_Search.PerformClick()
            ' A second search while the first runs is refused.
            f.Button_Search.PerformClick()
            WaitFor(d, "当前还在查找中,如果需要重新查找,请先停止查找!")
            f.Button_Stop.PerformClick()
            WaitFor(d, "计算终止!")
            Assert.True(sw.ElapsedMilliseconds < 30000)
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub CloseEndsSearch()
        ' Closing the window while it searches stops the search and closes it.
        Cmd.Run("escx=rand(400,1)")
        Cmd.Run("escy=sin(escx*3)+escx")
        Using d As New Dialogs
            Dim f = Open("escx", "escy")
            f.全选ToolStripMenuItem1.PerformClick()
            f.CheckBox_Implicit.Checked = True
            f.NumericUpDown_end.Value = 60
            f.Button_Search.PerformClick()
            f.Close()
            Assert.True(f.IsDisposed)
            WaitFor(d, "计算终止!")
        End Using
    End Sub

    <Fact>
    Public Sub PlotShowsFormulaAgainstData()
        Cmd.Run("esx=[1;2;3;4;5;6;7;8]")
        Cmd.Run("esy=2*esx+3*log(esx)")
        Using d As New Dialogs
            Dim f = Open("esx", "esy")
            ' Nothing found yet: 查看图形 opens no plot.
            Dim plots = Application.OpenForms.OfType(Of Global.plugin.二维绘图).Count
            f.ToolStripMenuItem1.PerformClick()
            Assert.Equal(plots, Application.OpenForms.OfType(Of Global.plugin.二维绘图).Count)
            f.Button_Search.PerformClick()
            WaitFor(d, "计算终止!")
            f.ListView_result.Items(0).Selected = True
            f.ToolStripMenuItem1.PerformClick()
            Assert.Equal(plots + 1, Application.OpenForms.OfType(Of Global.plugin.二维绘图).Count)
            Dim p = Application.OpenForms.OfType(Of Global.plugin.二维绘图).Last
            ' Line 0 is the formula's prediction, line 1 the data, both against the row number.
            Dim predicted = p.DrawCurve1.Lines(0).y, data = p.DrawCurve1.Lines(1).y
            For i = 0 To 7
                Assert.Equal(2 * Xs(i) + 3 * Math.Log(Xs(i)), predicted(i), 6)
                Assert.Equal(2 * Xs(i) + 3 * Math.Log(Xs(i)), data(i), 9)
            Next
            p.Close()
            f.Close()
        End Using
    End Sub
End Class
