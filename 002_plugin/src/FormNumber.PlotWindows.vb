' Builds plot windows from matrix variables and changes the look of existing curves. Plot and
' PlotY fill one 二维绘图 window's DrawCurve1, one with (x, y) pairs and the other with one shared x
' and several y series. PlotMulPic stacks one DrawCurve per (x, y) pair in a plain Form and wires
' the PlotMulPic_* handlers to it. Those handlers find the curve controls again through
' PlotMulPic_GetObjFromVar, then resize them to the window, save them as one PNG, or dispose their
' formObj on close. SetPlotFun and plotUpdate act on a 二维绘图 object that a variable already holds.
Imports System.Drawing.Imaging

Imports TalteVio

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Looks up the 二维绘图 held by variable f, redraws its curve control at the current size through
    ''' DrawCurve_SizeChanged, then calls ShowMatrix(1).
    ''' </summary>
    Private Sub plotUpdate(ByVal f As String)
        Dim p As 二维绘图 = Nothing
        If Not GetObjFromVar(f, p, "二维绘图") Then
            DispContant("参数有误", False)
            Exit Sub
        End If
        p.DrawCurve1.DrawCurve_SizeChanged()
        ShowMatrix(1)
    End Sub

    ''' <summary>
    ''' index is the 1-based number of a line in DrawCurve1.Lines; scolor and w are each optional
    ''' and skipped when empty. For example, index "2" with scolor "Red" lowercases the text to
    ''' "red" and sets Lines(1).Pen.Color to Color.Red.
    ''' </summary>
    Private Sub SetPlotFun(ByVal f As String, ByVal index As String, ByVal scolor As String, ByVal w As String)
        Dim mathindex As Integer
        Dim n As Double
        Dim p As 二维绘图 = Nothing
        Dim isDraw As Boolean
        If Not GetObjFromVar(f, p, "二维绘图") Then
            DispContant("第1个参数有误", False)
            Exit Sub
        End If
        If Not GetDoubleFromVar(index, n) Then
            DispContant("第2个参数有误", False)
            Exit Sub
        End If
        mathindex = CInt(n)
        ' The range check runs on the 1-based value, so for 3 lines only 1 to 3 pass. The
        ' decrement below turns it into the array index.
        If mathindex < 1 Or mathindex > p.DrawCurve1.Lines.Count Then
            DispContant("第2个参数范围有误", False)
            Exit Sub
        End If
        mathindex -= 1
        isDraw = False
        If scolor <> "" Then
            isDraw = True
            scolor = scolor.ToLower
            If scolor = "red" Then
                p.DrawCurve1.Lines(mathindex).Pen.Color = Color.Red
            ElseIf scolor = "blue" Then
                p.DrawCurve1.Lines(mathindex).Pen.Color = Color.Blue
            ElseIf scolor = "green" Then
                p.DrawCurve1.Lines(mathindex).Pen.Color = Color.Green
            ElseIf scolor = "yellow" Then
                p.DrawCurve1.Lines(mathindex).Pen.Color = Color.Yellow
            ElseIf scolor = "black" Then
                p.DrawCurve1.Lines(mathindex).Pen.Color = Color.Black
            ElseIf scolor = "pink" Then
                p.DrawCurve1.Lines(mathindex).Pen.Color = Color.Pink
            ElseIf scolor = "gray" Then
                p.DrawCurve1.Lines(mathindex).Pen.Color = Color.Gray
            Else
                isDraw = False
                Dim m As Matrix = Nothing
                ' If the text cannot be read as a matrix, the method returns here, so the width
                ' argument is not applied either.
                If Not GetMatrixFromVar(scolor, 3, m) Then Exit Sub
                If m.K1.Length = 3 Then
                    Dim cols() As Double = CopyArry2DTo1D(m.K1)
                    Dim re, g, b As Integer
                    re = CInt(cols(0))
                    g = CInt(cols(1))
                    b = CInt(cols(2))
                    If re >= 0 And re <= 255 And g >= 0 And g <= 255 And b >= 0 And b <= 255 Then
                        p.DrawCurve1.Lines(mathindex).Pen.Color = Color.FromArgb(re, g, b)
                        isDraw = True
                    End If
                End If
            End If
        End If
        ' The width is rounded by CInt and must be from 1 to 72. For example, "2.6" becomes a pen
        ' width of 3.
        If w <> "" Then
            If Not GetDoubleFromVar(w, n) Then
                DispContant("第4个参数有误", False)
                Exit Sub
            End If
            Dim w1 As Integer = CInt(n)
            If w1 < 1 Or w1 > 72 Then
                DispContant("第4个参数范围有误", False)
                Exit Sub
            End If
            isDraw = True
            p.DrawCurve1.Lines(mathindex).Pen.Width = w1
        End If
        ' isDraw is True only when a colour or width was actually changed, and that choice decides
        ' the argument passed to ShowMatrix.
        If isDraw Then
            ShowMatrix(1)
        Else
            ShowMatrix(0)
        End If
    End Sub

    ''' <summary>
    ''' var holds variable names taken as (x, y) pairs, and each pair becomes one ClassLine.
    ''' isPlotPoint switches between drawing connecting lines and drawing data points. When e is
    ''' given, the key press is consumed and a new line is started in the input box.
    ''' </summary>
    Public Sub Plot(ByVal var() As String, ByVal isPlotPoint As Boolean, ByRef e As KeyEventArgs)
        Dim p As New 二维绘图
        Dim rd As New Random(Environment.TickCount)
        Dim i, j, n As Integer
        Dim mathindex(0) As Integer
        n = var.Length - 1
        ReDim mathindex(n)
        p.Icon = Icon
        ' Every argument must name a matrix variable (GetMathIndex returns -1 otherwise). Every
        ' argument must also pass CheckDataIsNaNOrInf, where flag 1 means a NaN and flag 2 an
        ' infinity. The first failure shows a numbered message and stops before any window is
        ' shown.
        For i = 0 To n
            mathindex(i) = GetMathIndex(var(i))
            If mathindex(i) = -1 Then
                DispContant("第" + (i + 1).ToString + "个参数必须为矩阵变量", False)
                Exit Sub
            End If
            Dim flag As Byte = CheckDataIsNaNOrInf(Math1(mathindex(i)).K1)
            If flag = 1 Then
                DispContant("第" + (i + 1).ToString + "个参数里有非数字", False)
                Exit Sub
            ElseIf flag = 2 Then
                DispContant("第" + (i + 1).ToString + "个参数里有无穷大数字", False)
                Exit Sub
            End If
        Next
        ' Pairs are compared by total element count, so a 1x5 x and a 5x1 y are accepted as
        ' matching.
        For i = 0 To n - 1 Step 2
            If Math1(mathindex(i)).K1.Length <> Math1(mathindex(i + 1)).K1.Length Then
                DispContant("第" + (i + 1).ToString + "、" + (i + 2).ToString + "个矩阵变量维数不对应", False)
                Exit Sub
            End If
        Next
        ' Integer division drops an unpaired last argument. For example, 5 names give n = 1, so 2
        ' lines are drawn and the fifth name is only validated.
        n = var.Length \ 2 - 1
        ReDim p.DrawCurve1.Lines(n)
        j = 0
        For i = 0 To n
            Dim s As New ClassLine
            ' Each line is named after its y variable.
            s.Name = var(j + 1)
            s.YAxisIsLeft = True
            s.IsShowLine = Not isPlotPoint
            s.IsShowDataPoint = isPlotPoint
            s.x = CopyArry2DTo1D(Math1(mathindex(j)).K1)
            s.y = CopyArry2DTo1D(Math1(mathindex(j + 1)).K1)
            s.X_Is_Incremental = p.DrawCurve1.Data_Is_Incremental(s.x)
            ' The first five lines get fixed colours at width 2. Later lines get a random colour
            ' from the time-seeded Random, so their colours differ from run to run.
            Select Case i
                Case 0
                    s.Pen = New Pen(Brushes.Red, 2)
                Case 1
                    s.Pen = New Pen(Brushes.Blue, 2)
                Case 2
                    s.Pen = New Pen(Brushes.Green, 2)
                Case 3
                    s.Pen = New Pen(Brushes.Black, 2)
                Case 4
                    s.Pen = New Pen(Brushes.Gold, 2)
                Case Else
                    s.Pen = New Pen(New SolidBrush(Color.FromArgb(rd.Next(0, 255), rd.Next(0, 255), rd.Next(0, 255))), rd.Next(1, 2))
            End Select
            p.DrawCurve1.Lines(i) = s
            j += 2
        Next
        If Names IsNot Nothing AndAlso Names.Count <> 0 AndAlso Names(0) <> "" Then ShowObject(p)
        If e IsNot Nothing Then
            e.SuppressKeyPress = True
            RichTextBox_math1.AppendText(vbCrLf)
            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
        End If
        ' The window is shown before the DrawCurve set-up and drawing calls below. Those calls
        ' then run in this order: Initialization, GetBitSize, DrawAxis, DrawLine, UpData, and
        ' finally StartOK.
        p.Show()
        p.DrawCurve1.FunCall = AddressOf FunCall
        p.DrawCurve1.X_IsSame = False
        p.DrawCurve1.IsDoubleYAxis = False
        p.DrawCurve1.Initialization()
        p.DrawCurve1.Title = ""
        p.DrawCurve1.Axis_X_Text = "x"
        p.DrawCurve1.Axis_Y_Left_Text = "y"
        p.DrawCurve1.GetBitSize()
        p.DrawCurve1.DrawAxis()
        p.DrawCurve1.DrawLine()
        p.DrawCurve1.UpData()
        p.DrawCurve1.StartOK = True
        p.Focus()
    End Sub

    ''' <summary>
    ''' Collects every control whose type name ends in "DrawCurve", in the order of the form's
    ''' Controls collection. For windows built by PlotMulPic, that is top-to-bottom creation order.
    ''' DoEvents first lets pending window messages be handled before the scan.
    ''' </summary>
    Private Sub PlotMulPic_GetObjFromVar(ByRef mainForm As Form, ByRef objs As ArrayList)
        Application.DoEvents()
        For Each c As Control In mainForm.Controls
            If c.GetType.ToString.EndsWith("DrawCurve") Then
                objs.Add(c)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs when the user finishes dragging the window size. It shares the height equally among the
    ''' stacked curves with 10-pixel gaps. For example, a 600-high window with 3 curves gives (600 -
    ''' 60 - 20) / 3 = 173.33, which is stored as 173. Windows of 100 pixels or less in either
    ''' direction are ignored.
    ''' </summary>
    Private Sub PlotMulPic_ResizeEnd(ByVal mainForm As Form, ByVal e As EventArgs)
        Dim objs As ArrayList
        If mainForm.Width <= 100 Or mainForm.Height <= 100 Then Exit Sub
        objs = New ArrayList
        PlotMulPic_GetObjFromVar(mainForm, objs)
        If objs.Count = 0 Then Exit Sub
        Dim top, height As Integer
        Dim i As Integer
        top = 10
        height = (mainForm.Height - 56 - 4 - (objs.Count - 1) * 10) / objs.Count
        For i = 0 To objs.Count - 1
            Dim p As DrawCurve = objs(i)
            p.Top = top
            p.Height = height
            p.DrawCurve_SizeChanged()
            top += height + 10
        Next
    End Sub

    ''' <summary>
    ''' Double-clicking the window saves all stacked curves as one PNG. The canvas takes its size
    ''' from the first curve, which assumes all curves share that size. Two 764x265 curves give a
    ''' canvas of 784 x (530 + 20 + 10) = 784x560, with 10-pixel margins and gaps.
    ''' </summary>
    Private Sub PlotMulPic_DClick(ByVal sender As Form, ByVal e As EventArgs)
        Dim objs As New ArrayList
        PlotMulPic_GetObjFromVar(sender, objs)
        If objs.Count = 0 Then Exit Sub
        If objs.Count = 0 Then
            Exit Sub
        End If
        Dim sfd As New SaveFileDialog
        sfd.Filter = "*.png|*.png"
        sfd.FileName = GetTimeString()
        If sfd.ShowDialog <> DialogResult.OK Then Exit Sub
        Dim p As Control = CType(objs(0), DrawCurve)
        Dim imgwidth, imgheight, i As Integer
        imgwidth = p.Width
        imgheight = p.Height
        Dim clientWidth As Integer = imgwidth + 20
        Dim clientheight As Integer = imgheight * objs.Count + 20 + (objs.Count - 1) * 10
        Dim image As Bitmap = New Bitmap(clientWidth, clientheight)
        Dim g As Graphics = Graphics.FromImage(image)
        g.Clear(sender.BackColor)
        SetHQForGraph(g)
        Dim x, y As Integer
        x = 10
        y = 10
        For i = 0 To objs.Count - 1
            ' Each snapshot from getImage is disposed as soon as it has been drawn onto the
            ' canvas.
            Dim b As Bitmap = CType(objs(i), DrawCurve).getImage
            g.DrawImage(b, x, y)
            b.Dispose()
            y += imgheight + 10
        Next
        g.Dispose()
        ' The canvas is disposed even if Save throws. Only after a successful save does
        ' GotoFileAndSelectFile run.
        Try
            image.Save(sfd.FileName, ImageFormat.Png)
        Finally
            image.Dispose()
        End Try
        GotoFileAndSelectFile(sfd.FileName)
    End Sub

    ''' <summary>
    ''' ResizeEnd is not raised when a window is maximized or restored, so this SizeChanged handler
    ''' does the same re-layout in the maximized state and on leaving it (the last state is kept in Tag).
    ''' </summary>
    Private Sub PlotMulPic_Deactivate(ByVal sender As Object, ByVal e As EventArgs) Handles Me.SizeChanged
        ' The previous WindowState is read from Tag before Tag is overwritten. The re-layout
        ' therefore runs both when the window becomes maximized and on the first size change after
        ' it leaves that state.
        Dim last As Object = CType(sender, Form).Tag : CType(sender, Form).Tag = CType(sender, Form).WindowState
        If CType(sender, Form).WindowState <> FormWindowState.Maximized AndAlso Not Equals(last, FormWindowState.Maximized) Then Exit Sub
        If CType(sender, Form).Width <= 100 Or CType(sender, Form).Height <= 100 Then Exit Sub
        Dim objs As New ArrayList
        PlotMulPic_GetObjFromVar(sender, objs)
        If objs.Count = 0 Then Exit Sub
        If objs.Count = 0 Then
            Exit Sub
        End If
        Dim yt, height As Integer
        Dim i As Integer
        yt = 10
        height = (sender.Height - 56 - 4 - (objs.Count - 1) * 10) / objs.Count
        For i = 0 To objs.Count - 1
            Dim p As DrawCurve = objs(i)
            p.Top = yt
            p.Height = height
            yt += height + 10
            p.DrawCurve_SizeChanged()
        Next
    End Sub

    ''' <summary>
    ''' On close, disposes the formObj of each curve control that has one.
    ''' </summary>
    Private Sub PlotMulPic_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        For Each c As Control In sender.Controls
            If c.GetType.ToString.EndsWith("DrawCurve") Then
                Dim p As DrawCurve = c
                If p.formObj IsNot Nothing Then p.formObj.Dispose()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Exactly two names fall back to a single Plot window. Otherwise each (x, y) pair gets its own
    ''' DrawCurve stacked in one new Form. Unlike Plot, this path does not check for NaN or infinite
    ''' values.
    ''' </summary>
    Public Sub PlotMulPic(ByVal var() As String, ByVal isPlotPoint As Boolean, ByRef e As KeyEventArgs)
        If var.Length = 2 Then
            Plot(var, isPlotPoint, e)
            Exit Sub
        End If
        Dim rd As New Random(Environment.TickCount)
        Dim i, j, n, k As Integer
        Dim mathindex(0) As Integer
        n = var.Length - 1
        ReDim mathindex(n)
        For i = 0 To n
            mathindex(i) = GetMathIndex(var(i))
            If mathindex(i) = -1 Then
                DispContant("第" + (i + 1).ToString + "个参数必须为矩阵变量", False)
                Exit Sub
            End If
        Next
        For i = 0 To n - 1 Step 2
            If Math1(mathindex(i)).K1.Length <> Math1(mathindex(i + 1)).K1.Length Then
                DispContant("第" + (i + 1).ToString + "、" + (i + 2).ToString + "个矩阵变量维数不对应", False)
                Exit Sub
            End If
        Next
        n = var.Length \ 2 - 1
        Dim FormPlot As New Form
        Dim height As Integer = 200
        Dim width As Integer = 800
        FormPlot.Icon = Icon
        FormPlot.Width = width
        ' The initial form height is 200 per curve plus 10 per gap plus 60 for frame and margins.
        ' It is then raised to at least 600, or capped at screen height minus 40. For example, 2
        ' pairs (n = 1) give 470, which is raised to 600. Each curve then gets (600 - 10 - 34 -
        ' 26) / 2 = 265.
        FormPlot.Height = n * height + height + 20 + 6 + 34 + n * 10
        AddHandler FormPlot.SizeChanged, AddressOf PlotMulPic_Deactivate
        AddHandler FormPlot.FormClosing, AddressOf PlotMulPic_FormClosing
        AddHandler FormPlot.ResizeEnd, AddressOf PlotMulPic_ResizeEnd
        AddHandler FormPlot.DoubleClick, AddressOf PlotMulPic_DClick
        If FormPlot.Height < 600 Then
            FormPlot.Height = 600
            height = (FormPlot.Height - n * 10 - 34 - 26) / (n + 1)
        ElseIf My.Computer.Screen.Bounds.Height < FormPlot.Height + 40 Then
            FormPlot.Height = My.Computer.Screen.Bounds.Height - 40
            height = (FormPlot.Height - n * 10 - 34 - 26) / (n + 1)
            ' If capping to the screen leaves a curve less than 36 pixels high, the method stops
            ' with a message. The empty form has already had its handlers added at that point but
            ' has not been shown.
            If height < 36 Then
                DispContant("绘制的数据过多", False)
                Exit Sub
            End If
        End If
        j = 0
        Dim top As Integer = 10
        ' The form is shown before the curves are added, and each curve is drawn as it is created.
        FormPlot.Show()
        For i = 0 To n
            Dim p As New DrawCurve
            p.formPlot = FormPlot
            ReDim p.Lines(0)
            p.Width = width - 36
            p.Height = height
            p.Left = 10
            p.Top = top
            ' The anchor lets each curve's width follow the form. The resize handlers above set
            ' the height and Top.
            p.Anchor = AnchorStyles.Left Or AnchorStyles.Right
            FormPlot.BackColor = p.BackColor
            FormPlot.Controls.Add(p)
            p.InitImage()
            top += height + 10
            Dim s As New ClassLine
            ' Every curve here holds a single line, so the same line name is used in each.
            s.Name = "曲线0"
            s.YAxisIsLeft = True
            s.IsShowLine = Not isPlotPoint
            s.IsShowDataPoint = isPlotPoint
            s.x = CopyArry2DTo1D(Math1(mathindex(j)).K1)
            s.y = CopyArry2DTo1D(Math1(mathindex(j + 1)).K1)
            s.X_Is_Incremental = p.Data_Is_Incremental(s.x)
            j += 2
            Select Case i
                Case 0
                    s.Pen = New Pen(Brushes.Red, 2)
                Case 1
                    s.Pen = New Pen(Brushes.Blue, 2)
                Case 2
                    s.Pen = New Pen(Brushes.Green, 2)
                Case 3
                    s.Pen = New Pen(Brushes.Black, 2)
                Case 4
                    s.Pen = New Pen(Brushes.Gold, 2)
                Case Else
                    s.Pen = New Pen(New SolidBrush(Color.FromArgb(rd.Next(0, 255), rd.Next(0, 255), rd.Next(0, 255))), rd.Next(1, 2))
            End Select
            p.Lines(0) = s
            p.FunCall = AddressOf FunCall
            p.X_IsSame = False
            p.IsDoubleYAxis = False
            p.Initialization()
            p.Title = ""
            p.Axis_X_Text = "x"
            p.Axis_Y_Left_Text = "y"
            p.GetBitSize()
            p.DrawAxis()
            p.DrawLine()
            p.UpData()
            p.StartOK = True
            p.IsLine = True
        Next
        If Names IsNot Nothing AndAlso Names.Count <> 0 AndAlso Names(0) <> "" Then ShowObject(FormPlot)
        If e IsNot Nothing Then
            e.SuppressKeyPress = True
            RichTextBox_math1.AppendText(vbCrLf)
            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
        End If
        FormPlot.Focus()
    End Sub

    ''' <summary>
    ''' The first name is the shared x vector and every further name is a y series of the same
    ''' element count. Each argument goes through the same validation as in Plot.
    ''' </summary>
    Public Sub PlotY(ByVal var() As String, ByRef e As KeyEventArgs)
        Dim p As New 二维绘图
        Dim rd As New Random(Environment.TickCount)
        Dim i, j, n As Integer
        Dim mathindex(0) As Integer
        n = var.Length - 1
        ReDim mathindex(n)
        p.Icon = Icon
        For i = 0 To n
            mathindex(i) = GetMathIndex(var(i))
            If mathindex(i) = -1 Then
                DispContant("第" + (i + 1).ToString + "个参数必须为矩阵变量", False)
                Exit Sub
            End If
            Dim flag As Byte = CheckDataIsNaNOrInf(Math1(mathindex(i)).K1)
            If flag = 1 Then
                DispContant("第" + (i + 1).ToString + "个参数有非数字", False)
                Exit Sub
            ElseIf flag = 2 Then
                DispContant("第" + (i + 1).ToString + "个参数有无穷大数字", False)
                Exit Sub
            End If
        Next
        For i = 1 To n
            If Math1(mathindex(i)).K1.Length <> Math1(mathindex(0)).K1.Length Then
                DispContant("第" + (i + 1).ToString + "个矩阵变量维数与第1个参数不对应", False)
                Exit Sub
            End If
        Next
        ReDim p.DrawCurve1.Lines(n)
        Dim s0 As New ClassLine
        s0.x = CopyArry2DTo1D(Math1(mathindex(0)).K1)
        s0.EndIndex = s0.x.Length - 1
        p.DrawCurve1.Lines(0) = s0
        For i = 1 To n
            Dim s As New ClassLine
            s.Name = "曲线" + i.ToString
            s.YAxisIsLeft = True
            s.IsShowLine = True
            s.IsShowDataPoint = False
            s.y = CopyArry2DTo1D(Math1(mathindex(i)).K1)
            ' The colour choice uses i - 1, so the first y series is red as in Plot.
            Select Case i - 1
                Case 0
                    s.Pen = New Pen(Brushes.Red, 2)
                Case 1
                    s.Pen = New Pen(Brushes.Blue, 2)
                Case 2
                    s.Pen = New Pen(Brushes.Green, 2)
                Case 3
                    s.Pen = New Pen(Brushes.Black, 2)
                Case 4
                    s.Pen = New Pen(Brushes.Gold, 2)
                Case Else
                    s.Pen = New Pen(New SolidBrush(Color.FromArgb(rd.Next(0, 255), rd.Next(0, 255), rd.Next(0, 255))), rd.Next(1, 2))
            End Select
            s.EndIndex = s.y.Length - 1
            p.DrawCurve1.Lines(i) = s
            ' Each y curve is added to the control's menu strip as it is stored. MatchCall runs
            ' once after all the curves are in place.
            p.DrawCurve1.AddCurveToMenuStrip(i)
        Next
        p.DrawCurve1.MatchCall()
        If Names IsNot Nothing AndAlso Names.Count <> 0 AndAlso Names(0) <> "" Then ShowObject(p)
        ' When IsRunMulComment is True, the key press is not consumed and the input box is left as
        ' it is.
        If Not IsRunMulComment Then
            If e IsNot Nothing Then e.SuppressKeyPress = True
            RichTextBox_math1.AppendText(vbCrLf)
            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
        End If
        p.Show()
        p.DrawCurve1.FunCall = AddressOf FunCall
        p.DrawCurve1.X_IsSame = True
        p.DrawCurve1.X_Is_Incremental = p.DrawCurve1.Data_Is_Incremental(p.DrawCurve1.Lines(0).x)
        p.DrawCurve1.Title = ""
        p.DrawCurve1.Axis_X_Text = "x"
        p.DrawCurve1.Axis_Y_Left_Text = "y"
        p.DrawCurve1.IsDoubleYAxis = False
        ' GetMaxMinStep is called before GetBitSize, DrawAxis and DrawLine_Same. X_Is_Incremental
        ' is set just before it from the shared x stored in Lines(0).
        p.DrawCurve1.GetMaxMinStep(False)
        p.DrawCurve1.GetBitSize()
        p.DrawCurve1.DrawAxis()
        p.DrawCurve1.IsLine = True
        p.DrawCurve1.DrawLine_Same()
        p.DrawCurve1.UpData()
        p.DrawCurve1.StartOK = True
        p.Focus()
    End Sub
End Class
