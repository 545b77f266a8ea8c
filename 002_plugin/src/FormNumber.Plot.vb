Imports System.Text.RegularExpressions
Partial Public Class FormNumber
    Inherits Form

    ' Plot commands of Case_p (FormNumber.CaseP.vb). Curves go to a 二维绘图 window the way Plot
    ' (FormNumber.PlotWindows.vb) fills it; bars and areas go to Form_PlotBar.

    Private Function PlotMatrix1D(ByVal s As String, ByVal k As Integer, ByRef v() As Double) As Boolean
        Dim m As Matrix = Nothing
        If Not GetMatrixFromVar(s, k, m) Then Return False
        If CheckDataIsNaNOrInf(m.K1) <> 0 Then DispContant("第" & k.ToString & "个参数里有非数字或无穷大数字", False) : Return False
        v = CopyArry2DTo1D(m.K1)
        Return True
    End Function

    Private Shared Function PlotPen(ByVal i As Integer, ByVal rd As Random) As Pen
        Dim c() As Brush = {Brushes.Red, Brushes.Blue, Brushes.Green, Brushes.Black, Brushes.Gold}
        If i < c.Length Then Return New Pen(c(i), 2)
        Return New Pen(New SolidBrush(Color.FromArgb(rd.Next(0, 255), rd.Next(0, 255), rd.Next(0, 255))), 1)
    End Function

    ''' <summary>Opens a 二维绘图 window with the curves, as Plot does.</summary>
    Private Sub PlotShowCurves(ByVal lines As List(Of ClassLine), ByVal xName As String, ByVal yName As String, ByVal y2Name As String, ByRef e As KeyEventArgs)
        Dim p As New 二维绘图
        p.Icon = Icon
        Dim rd As New Random(Environment.TickCount)
        ReDim p.DrawCurve1.Lines(lines.Count - 1)
        For i = 0 To lines.Count - 1
            lines(i).Pen = PlotPen(i, rd)
            lines(i).X_Is_Incremental = p.DrawCurve1.Data_Is_Incremental(lines(i).x)
            p.DrawCurve1.Lines(i) = lines(i)
        Next
        If Names IsNot Nothing AndAlso Names.Count <> 0 AndAlso Names(0) <> "" Then ShowObject(p)
        If e IsNot Nothing Then
            e.SuppressKeyPress = True
            RichTextBox_math1.AppendText(vbCrLf)
            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
        End If
        p.Show()
        p.DrawCurve1.FunCall = AddressOf FunCall
        p.DrawCurve1.X_IsSame = False
        p.DrawCurve1.IsDoubleYAxis = y2Name <> ""
        p.DrawCurve1.Initialization()
        p.DrawCurve1.Title = ""
        p.DrawCurve1.Axis_X_Text = xName
        p.DrawCurve1.Axis_Y_Left_Text = yName
        If y2Name <> "" Then p.DrawCurve1.Axis_Y_Right_Text = y2Name
        p.DrawCurve1.GetBitSize()
        p.DrawCurve1.DrawAxis()
        p.DrawCurve1.DrawLine()
        p.DrawCurve1.UpData()
        p.DrawCurve1.StartOK = True
        p.Focus()
    End Sub

    Private Shared Function PlotLine(ByVal x() As Double, ByVal y() As Double, ByVal name As String, ByVal left As Boolean, ByVal points As Boolean) As ClassLine
        Dim s As New ClassLine
        s.Name = name : s.x = x : s.y = y : s.YAxisIsLeft = left
        s.IsShowLine = Not points : s.IsShowDataPoint = points
        Return s
    End Function

    ''' <summary>plotyy(x1,y1,x2,y2[,...]): the pairs (x,y); the first on the left y axis, the others on the right.</summary>
    Private Sub PlotYY(ByVal arry() As String, ByRef e As KeyEventArgs)
        Dim lines As New List(Of ClassLine)
        For i = 0 To arry.Length - 2 Step 2
            Dim x() As Double = Nothing, y() As Double = Nothing
            If Not PlotMatrix1D(arry(i), i + 1, x) OrElse Not PlotMatrix1D(arry(i + 1), i + 2, y) Then Exit Sub
            If x.Length <> y.Length Then DispContant("第" & (i + 1).ToString & "、" & (i + 2).ToString & "个矩阵变量维数不对应", False) : Exit Sub
            lines.Add(PlotLine(x, y, arry(i + 1), i = 0, False))
        Next
        PlotShowCurves(lines, "x", arry(1), arry(3), e)
    End Sub

    ''' <summary>plotfft(x[,fs]): the amplitude spectrum of x sampled at fs.</summary>
    Private Sub PlotFFT(ByVal x As String, ByVal fs As String, ByRef e As KeyEventArgs)
        Dim v() As Double = Nothing, f As Double
        If Not PlotMatrix1D(x, 1, v) OrElse Not ArgDouble(fs, 2, f) Then Exit Sub
        If v.Length < 2 Then DispContant("第1个参数至少需要2个数据", False) : Exit Sub
        If f <= 0 Then DispContant("第2个参数必须大于0", False) : Exit Sub
        Dim rx(v.Length - 1), ry(v.Length - 1) As Double
        Dim n As Integer = data_plotFFT(v(0), v.Length, f, rx(0), ry(0))
        If n < 1 Then DispContant("计算出错", False) : Exit Sub
        ReDim Preserve rx(n - 1) : ReDim Preserve ry(n - 1)
        PlotShowCurves(New List(Of ClassLine) From {PlotLine(rx, ry, "FFT", True, False)}, "f", "|X(f)|", "", e)
    End Sub

    ''' <summary>plotpolar(θ1,r1[,θ2,r2...]): polar curves r(θ), drawn at (r cos θ, r sin θ).</summary>
    Private Sub PlotPolar(ByVal arry() As String, ByRef e As KeyEventArgs)
        Dim lines As New List(Of ClassLine)
        For i = 0 To arry.Length - 2 Step 2
            Dim t() As Double = Nothing, r() As Double = Nothing
            If Not PlotMatrix1D(arry(i), i + 1, t) OrElse Not PlotMatrix1D(arry(i + 1), i + 2, r) Then Exit Sub
            If t.Length <> r.Length Then DispContant("第" & (i + 1).ToString & "、" & (i + 2).ToString & "个矩阵变量维数不对应", False) : Exit Sub
            lines.Add(PlotLine(t.Select(Function(a, k) r(k) * Math.Cos(a)).ToArray, t.Select(Function(a, k) r(k) * Math.Sin(a)).ToArray, arry(i + 1), True, False))
        Next
        PlotShowCurves(lines, "x", "y", "", e)
    End Sub

    ''' <summary>
    ''' plotlines2d / plotploygon2d(x1,y1,name1[,x2,y2,name2...][,xname,yname]): broken lines
    ''' through the points; a polygon is closed back to its first point.
    ''' </summary>
    Private Sub PlotLines2D(ByVal arry() As String, ByVal isPolygon As Boolean, ByRef e As KeyEventArgs)
        Dim lines As New List(Of ClassLine)
        Dim n As Integer = arry.Length \ 3
        For i = 0 To n - 1
            Dim x() As Double = Nothing, y() As Double = Nothing
            If Not PlotMatrix1D(arry(3 * i), 3 * i + 1, x) OrElse Not PlotMatrix1D(arry(3 * i + 1), 3 * i + 2, y) Then Exit Sub
            If x.Length <> y.Length OrElse x.Length = 0 Then DispContant("第" & (3 * i + 1).ToString & "、" & (3 * i + 2).ToString & "个矩阵变量维数不对应", False) : Exit Sub
            If isPolygon Then x = x.Concat({x(0)}).ToArray : y = y.Concat({y(0)}).ToArray
            lines.Add(PlotLine(x, y, ArgText(arry(3 * i + 2)), True, False))
        Next
        If lines.Count = 0 Then DispContant("参数个数有误", False) : Exit Sub
        Dim xn As String = If(arry.Length Mod 3 = 2, ArgText(arry(arry.Length - 2)), "x")
        Dim yn As String = If(arry.Length Mod 3 = 2, ArgText(arry(arry.Length - 1)), "y")
        PlotShowCurves(lines, xn, yn, "", e)
    End Sub

    ''' <summary>
    ''' plotlog(x1,y1[,x2,y2...][,base]) (type 0): y on a logarithmic scale; plotlog2 (type 1):
    ''' both axes. Values are drawn as their logarithms to base (default 10); pairs that are not
    ''' positive are left out.
    ''' </summary>
    Private Sub PlotLog(ParamArray ByVal a() As Object)
        Dim type As Integer = CInt(a(a.Length - 1))
        Dim args As List(Of String) = a.Take(a.Length - 1).Select(Function(o) If(o Is Nothing, "", CStr(o))).Where(Function(s) s <> "").ToList
        Dim bs As Double = 10
        If args.Count Mod 2 = 1 Then
            If Not ArgDouble(args(args.Count - 1), args.Count, bs) Then Exit Sub
            If bs <= 0 OrElse bs = 1 Then DispContant("对数的底必须大于0且不等于1", False) : Exit Sub
            args.RemoveAt(args.Count - 1)
        End If
        Dim lines As New List(Of ClassLine)
        For i = 0 To args.Count - 2 Step 2
            Dim x() As Double = Nothing, y() As Double = Nothing
            If Not PlotMatrix1D(args(i), i + 1, x) OrElse Not PlotMatrix1D(args(i + 1), i + 2, y) Then Exit Sub
            If x.Length <> y.Length Then DispContant("第" & (i + 1).ToString & "、" & (i + 2).ToString & "个矩阵变量维数不对应", False) : Exit Sub
            Dim keep = Enumerable.Range(0, x.Length).Where(Function(k) y(k) > 0 AndAlso (type = 0 OrElse x(k) > 0)).ToArray
            If keep.Length = 0 Then DispContant("第" & (i + 2).ToString & "个参数没有正数", False) : Exit Sub
            lines.Add(PlotLine(keep.Select(Function(k) If(type = 0, x(k), Math.Log(x(k), bs))).ToArray, keep.Select(Function(k) Math.Log(y(k), bs)).ToArray, args(i + 1), True, False))
        Next
        Dim ln As String = If(bs = 10, "lg", "log" & bs.ToString)
        PlotShowCurves(lines, If(type = 0, "x", ln & "(x)"), ln & "(y)", "", e:=Nothing)
    End Sub

    ''' <summary>
    ''' plotbar (type 0) / plotarea (type 1)(y[,labels[,title[,xname[,yname[,down[,x[,width]]]]]]]):
    ''' opens Form_PlotBar with the bars (or the area) from down (default 0) up to y.
    ''' </summary>
    Private Sub PlotBarArea(ByVal arry() As String, ByVal type As Byte, ByRef e As KeyEventArgs)
        If arry.Length = 0 OrElse arry(0) = "" Then DispContant("第1个参数必须为矩阵变量", False) : Exit Sub
        ReDim Preserve arry(7)
        Dim FC As New Form_PlotBar
        If Not PlotMatrix1D(arry(0), 1, FC.BarUp_Y) Then Exit Sub
        Dim n As Integer = FC.BarUp_Y.Length
        FC.YLabel = If(arry(1) = "", New String(n - 1) {}, ArgText(arry(1)).Split(","c))
        If FC.YLabel.Length < n Then ReDim Preserve FC.YLabel(n - 1)
        If arry(2) <> "" Then FC.Title = ArgText(arry(2))
        If arry(3) <> "" Then FC.XAxisName = ArgText(arry(3))
        If arry(4) <> "" Then FC.YAxisName = ArgText(arry(4))
        For k = 5 To 7
            If arry(k) = "" Then Continue For
            Dim v() As Double = Nothing
            If Not PlotMatrix1D(arry(k), k + 1, v) Then Exit Sub
            If v.Length <> n Then DispContant("第" & (k + 1).ToString & "个参数与第1个参数维数不一致", False) : Exit Sub
            If k = 5 Then FC.BarDown_Y = v Else If k = 6 Then FC.BarX = v Else FC.BarY_X_Witdh = v
        Next
        FC.DrawType = type
        FC.BarInit()
        FC.Show()
        If IsRunMulComment = False Then
            If e IsNot Nothing Then e.SuppressKeyPress = True
            RichTextBox_math1.AppendText(vbCrLf)
            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
        End If
        FC.Focus()
        ShowObject(FC, 0)
    End Sub

    Private Sub PlotBar(ByVal arry() As String, ByRef e As KeyEventArgs)
        PlotBarArea(arry, 0, e)
    End Sub

    Private Sub PlotArea(ByVal arry() As String, ByRef e As KeyEventArgs)
        PlotBarArea(arry, 1, e)
    End Sub

    ''' <summary>
    ''' plotimplicit2(f,min,max,n[,ymin,ymax[,level]]) draws the points of f(x,y) = level on an n×n
    ''' grid; plotimplicit3(f,min,max,n[,ymin,ymax,zmin,zmax[,...,level]]) the points of
    ''' f(x,y,z) = level on an n³ grid, as a 3D point plot. An empty level is 0.
    ''' </summary>
    Private Sub ImplicitFunction(ByVal f As String, ByVal min0 As String, ByVal max0 As String, ByVal n0 As String, ByVal ymin0 As String, ByVal ymax0 As String,
                                 ByVal zmin0 As String, ByVal zmax0 As String, ByVal p9 As String, ByVal p10 As String, ByVal level0 As String, ByVal dimN As Integer, ByRef e As KeyEventArgs)
        Dim a, b, n, ya, yb, za, zb, lv As Double
        If Not ArgDouble(min0, 2, a) OrElse Not ArgDouble(max0, 3, b) OrElse Not ArgDouble(n0, 4, n) OrElse Not NLinNum(ymin0, a, 5, ya) OrElse
           Not NLinNum(ymax0, b, 6, yb) OrElse Not NLinNum(zmin0, a, 7, za) OrElse Not NLinNum(zmax0, b, 8, zb) OrElse Not NLinNum(level0, 0, 11, lv) Then Exit Sub
        If n < 2 OrElse n > If(dimN = 2, 2000, 200) Then DispContant("第4个参数范围有误", False) : Exit Sub
        Dim vars() As String = If(dimN = 2, {"x", "y"}, {"x", "y", "z"})
        Dim fun As NLinFun_D = NLinCompile({getSymMatrix(f)}, vars, {})
        If fun Is Nothing Then Exit Sub
        Dim m As Integer = CInt(n), r(0) As Double
        Dim lo() As Double = {a, ya, za}, hi() As Double = {b, yb, zb}
        Dim val = Function(p() As Double) As Double
                      Try
                          fun(p, {}, r) : Return r(0) - lv
                      Catch ex As Exception
                          Return Double.NaN
                      End Try
                  End Function
        Dim px, py, pz As New List(Of Double)
        Dim kMax As Integer = If(dimN = 2, 0, m)
        ' a point is kept where f − level changes sign along a grid edge (linear interpolation)
        For i = 0 To m : For j = 0 To m : For k = 0 To kMax
                    Dim p0() As Double = {lo(0) + (hi(0) - lo(0)) * i / m, lo(1) + (hi(1) - lo(1)) * j / m, lo(2) + (hi(2) - lo(2)) * k / Math.Max(1, m)}
                    Dim v0 As Double = val(p0)
                    If Double.IsNaN(v0) Then Continue For
                    For d = 0 To dimN - 1
                        Dim p1() As Double = CType(p0.Clone, Double())
                        p1(d) += (hi(d) - lo(d)) / m
                        If p1(d) > hi(d) + 1.0E-12 Then Continue For
                        Dim v1 As Double = val(p1)
                        If Double.IsNaN(v1) OrElse (v0 > 0) = (v1 > 0) AndAlso v0 <> 0 Then Continue For
                        Dim t As Double = If(v0 = v1, 0, v0 / (v0 - v1))
                        px.Add(p0(0) + t * (p1(0) - p0(0))) : py.Add(p0(1) + t * (p1(1) - p0(1))) : pz.Add(p0(2) + t * (p1(2) - p0(2)))
                    Next
                Next : Next : Next
        If px.Count = 0 Then DispContant("在给定范围内没有找到曲线上的点", False) : Exit Sub
        If dimN = 2 Then
            PlotShowCurves(New List(Of ClassLine) From {PlotLine(px.ToArray, py.ToArray, getSymMatrix(f), True, True)}, "x", "y", "", e)
        Else
            ' Plot3D reads matrix variables: the points are stored as implicit_x/y/z
            Dim cols() As List(Of Double) = {px, py, pz}, nm() As String = {"implicit_x", "implicit_y", "implicit_z"}
            For c = 0 To 2
                Dim k2(cols(c).Count - 1, 0) As Double
                For i = 0 To cols(c).Count - 1 : k2(i, 0) = cols(c)(i) : Next
                ShowMatrix(k2, nm(c))
            Next
            Plot3D(nm, -1, e)
        End If
    End Sub

End Class
