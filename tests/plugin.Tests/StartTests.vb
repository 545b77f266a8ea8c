Imports TalteVio

''' <summary>
''' The program's start: the main window as ProgramStartup opens it, the host's call, and the
''' plotting control drawing a curve.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub MainWindowOpensFromStartPath()
        ' ProgramStartup runs the default instance, which the code reaches as FormNumber.X.
        Dim f = Cmd.Main()
        Assert.True(f.Visible)
        Assert.True(f.RichTextBox_math1.Visible)
    End Sub

    <Fact>
    Public Sub HostOpenShowsMainWindow()
        Dim p As New Global.plugin.plugin
        Assert.False(String.IsNullOrEmpty(p.Name()))
        Dim before As Integer = Application.OpenForms.OfType(Of Global.plugin.FormNumber).Count
        p.Open()
        Application.DoEvents()
        Dim opened = Application.OpenForms.OfType(Of Global.plugin.FormNumber).ToList
        Assert.Equal(before + 1, opened.Count)
        opened.Last.Close()
    End Sub

    <Fact>
    Public Sub DrawCurveDrawsClassLine()
        Dim f As New Form With {.Width = 400, .Height = 300}
        Dim d As New DrawCurve With {.Dock = DockStyle.Fill}
        f.Controls.Add(d)
        f.Show()
        Application.DoEvents()
        Dim l As New ClassLine With {.Name = "c", .x = {0, 1, 2, 3, 4}, .y = {0, 1, 4, 9, 16}, .Pen = New Pen(Color.Red, 3)}
        d.Lines = {l}
        d.X_IsSame = False
        d.Initialization()
        d.GetBitSize()
        d.DrawAxis()
        d.DrawLine()
        d.UpData()
        Assert.Equal(16.0, l.Max_y)
        Dim bmp As Bitmap = d.getImage()
        Dim red As Integer = 0
        For x As Integer = 0 To bmp.Width - 1 Step 2
            For y As Integer = 0 To bmp.Height - 1 Step 2
                Dim c As Color = bmp.GetPixel(x, y)
                If c.R > 200 AndAlso c.G < 80 AndAlso c.B < 80 Then red += 1
            Next
        Next
        Assert.True(red > 20, "red pixels: " & red)
        f.Close()
    End Sub

    <Fact>
    Public Sub DrawCurveSelectionMeanReadsItsOwnCurve()
        ' Curve 1 shares the x of curve 0; its mean over x 1..3 is (20 + 30 + 40) / 3.
        Dim f As New Form With {.Width = 400, .Height = 300}
        Dim d As New DrawCurve With {.Dock = DockStyle.Fill}
        f.Controls.Add(d)
        f.Show()
        Application.DoEvents()
        d.Lines = {New ClassLine With {.x = {0, 1, 2, 3, 4}, .y = {0, 0, 0, 0, 0}}, New ClassLine With {.Name = "c", .y = {10, 20, 30, 40, 50}}}
        d.AddCurveToMenuStrip(1)
        Dim menu = CType(GetType(DrawCurve).GetProperty("曲线ToolStripMenuItem", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(d), ToolStripMenuItem)
        Dim curve = menu.DropDownItems.OfType(Of ToolStripMenuItem).Last
        Dim area = curve.DropDownItems.OfType(Of ToolStripMenuItem).First(Function(i) i.Text = "选区")
        Dim mean = CType(area.DropDownItems.OfType(Of ToolStripMenuItem).First(Function(i) i.Text = "测量").DropDownItems(1), ToolStripMenuItem)
        Try
            For Each c In {New Double() {3, 1, 30}, New Double() {10, 8, 50}}
                ' The second selection lies right of every point: the nearest point, the last, is shown.
                d.SelectArea = {Nothing, New ClassSelect With {.A = c(0), .B = c(1)}}
                Using dl As New Dialogs()
                    mean.PerformClick()
                    Assert.Contains("平均值 = " & c(2).ToString, String.Join("|", dl.Texts))
                End Using
            Next
        Finally
            f.Close()
        End Try
    End Sub
End Class
