Imports TalteVio

''' <summary>
''' The program's start: the main window as ProgramStartup opens it, the host's call, and the
''' plotting control drawing a curve.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub MainWindowOpensFromStartPath()
        Dim f As New Global.plugin.FormNumber
        f.Show()
        Application.DoEvents()
        Assert.True(f.Visible)
        Assert.True(f.Controls.Find("RichTextBox_math1", True).Single.Visible)
        f.Close()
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
End Class
