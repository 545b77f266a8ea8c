' Renders plotted lines into an off-screen bitmap, sizes the plot area, and reacts to mouse
' movement over P_Main by panning or zooming axes, dragging selection edges, moving one line's
' data, or showing interpolated values under the cursor. GetBitSize measures fonts and labels to
' set the plot origin (Bit_Draw_x, Bit_Draw_y), its size (Bit_Draw_w, Bit_Draw_h) and the Zoom
' factors. Every data-to-pixel and pixel-to-data conversion here depends on those values, so
' GetBitSize must run after ranges or labels change and before drawing. LoadInfo, run from the
' Load handler, sets default ranges and labels and then calls GetBitSize, DrawAxis and UpData in
' that order. Obj_MouseMove dispatches on MouseType, uses the IsRun flag to drop re-entrant events
' and the SystemTime tick count to throttle work.
Partial Public Class DrawCurve
    Inherits UserControl
#Region "私有参数"

#Region "坐标轴参数"
#End Region

#Region "选择区域"
#End Region
#End Region
#Region "属性"
    '允许添加多个线对象
#End Region

#Region "多曲线"
    ''' <summary>
    ''' Draws each visible line into Bit_Line in groups of PoltLineN points. With IsClose True each
    ''' group is a closed polygon; otherwise it is an open spline or polyline, chosen by
    ''' line.isDrawCurve. A line is skipped unless its x extent overlaps MinX..MaxX and its y extent
    ''' overlaps the range of the axis it belongs to.
    ''' </summary>
    Public Sub DrawMulLines(ByRef IsClose As Boolean)
        ' The bitmap is recreated only when the plot size from GetBitSize has changed; otherwise
        ' it is reused and cleared below.
        If Bit_Line.Width <> Bit_Draw_w Or Bit_Line.Height <> Bit_Draw_h Then
            Bit_Line.Dispose()
            Bit_Line = New Bitmap(Bit_Draw_w, Bit_Draw_h)
        End If

        Dim g As Graphics = Graphics.FromImage(Bit_Line)
        g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality  '设置合成图像的呈现质量
        g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBilinear '双线性插值算法
        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality '抗锯齿

        ' While a selection area is active, the bitmap is cleared to Color.Transparent instead of
        ' DrawBackColor.
        If IsSelectArea = False Then
            g.Clear(DrawBackColor)
        Else
            g.Clear(Color.Transparent)
        End If

        If IsShowGrid = True Then DrawGrid(g)

        If IsLine = True Then
            Dim i As Integer
            Dim j As Integer
            Dim line As ClassLine
            ' Pixel y is height minus the scaled value, so larger values go up; e.g. height 200,
            ' MinYLeft 0, Zoom_Y_Left 10 and value 5 give pixel 150.
            Dim y As Integer = Bit_Line.Height
            If IsClose = True Then
                For Each line In Lines
                    If line.IsShowLine = True And line.Max_x > MinX And line.Min_x < MaxX Then
                        ' DrawP is a shared buffer that is resized only when its length differs
                        ' from this line's PoltLineN, so each draw call gets exactly PoltLineN
                        ' points.
                        If Me.DrawP.Length <> line.PoltLineN Then ReDim Me.DrawP(0 To line.PoltLineN - 1)
                        i = line.StartIndex
                        If line.YAxisIsLeft = True Then
                            If line.Max_y > MinYLeft And line.Min_y < MaxYLeft Then
                                ' Each pass consumes PoltLineN consecutive points and stops when
                                ' fewer remain before EndIndex; e.g. StartIndex 0, EndIndex 9,
                                ' PoltLineN 4 draws points 0-3 and 4-7, then i=8 exceeds 6 and
                                ' points 8-9 are not drawn.
                                While i <= line.EndIndex + 1 - line.PoltLineN
                                    For j = 0 To line.PoltLineN - 1
                                        ' Pixel x is (x - MinX) * Zoom_X; with MinX 0 and Zoom_X
                                        ' 4, x = 25 maps to pixel 100.
                                        DrawP(j).X = (line.x(i) - MinX) * Zoom_X
                                        DrawP(j).Y = y - (line.y(i) - MinYLeft) * Zoom_Y_Left
                                        i += 1
                                    Next
                                    g.DrawPolygon(line.Pen, DrawP)
                                End While
                            End If
                        Else
                            ' Right-axis lines are culled and mapped with MinYRight, MaxYRight and
                            ' Zoom_Y_Right instead of the left-axis values.
                            If line.Max_y > MinYRight And line.Min_y < MaxYRight Then
                                For i = line.StartIndex To line.EndIndex - 1 Step 2
                                    While i <= line.EndIndex + 1 - line.PoltLineN
                                        For j = 0 To line.PoltLineN - 1
                                            DrawP(j).X = (line.x(i) - MinX) * Zoom_X
                                            DrawP(j).Y = y - (line.y(i) - MinYRight) * Zoom_Y_Right
                                            i += 1
                                        Next
                                        g.DrawPolygon(line.Pen, DrawP)
                                    End While
                                Next
                            End If
                        End If
                    End If
                Next
            Else
                For Each line In Lines
                    If line.IsShowLine = True And line.Max_x > MinX And line.Min_x < MaxX Then
                        If Me.DrawP.Length <> line.PoltLineN Then ReDim Me.DrawP(0 To line.PoltLineN - 1)
                        i = line.StartIndex
                        If line.YAxisIsLeft = True Then
                            If line.Max_y > MinYLeft And line.Min_y < MaxYLeft Then
                                While i <= line.EndIndex + 1 - line.PoltLineN
                                    For j = 0 To line.PoltLineN - 1
                                        DrawP(j).X = (line.x(i) - MinX) * Zoom_X
                                        DrawP(j).Y = y - (line.y(i) - MinYLeft) * Zoom_Y_Left
                                        i += 1
                                    Next
                                    ' DrawCurve passes a cardinal spline through the points;
                                    ' DrawLines joins them with straight segments.
                                    If line.isDrawCurve Then
                                        g.DrawCurve(line.Pen, DrawP)
                                    Else
                                        g.DrawLines(line.Pen, DrawP)
                                    End If
                                End While
                            End If
                        Else
                            If line.Max_y > MinYRight And line.Min_y < MaxYRight Then
                                For i = line.StartIndex To line.EndIndex - 1 Step 2
                                    While i <= line.EndIndex + 1 - line.PoltLineN
                                        For j = 0 To line.PoltLineN - 1
                                            DrawP(j).X = (line.x(i) - MinX) * Zoom_X
                                            DrawP(j).Y = y - (line.y(i) - MinYRight) * Zoom_Y_Right
                                            i += 1
                                        Next

                                        If line.isDrawCurve Then
                                            g.DrawCurve(line.Pen, DrawP)
                                        Else
                                            g.DrawLines(line.Pen, DrawP)
                                        End If
                                    End While
                                Next
                            End If
                        End If
                    End If
                Next
            End If
            g.Save()
        End If
        g.Dispose()
    End Sub
#End Region

    ''' <summary>
    ''' Resets the display flags, rebuilds the curve menu from Lines, calls MatchCall, and sets the
    ''' label menu text to 隐藏 or 显示 from IsShowLabel.
    ''' </summary>
    Public Sub Initialization()
        '初始化数据
        XNotSame(True)
        IsShowXAxis = True
        IsLine = True
        X_IsSame = False

        曲线ToolStripMenuItem.DropDownItems.Clear()
        For i As Integer = 0 To Lines.Length - 1
            ' Lines whose y array holds exactly one value get no menu entry.
            If Lines(i).y.Length <> 1 Then
                Call AddCurveToMenuStrip(i)
            End If
        Next

        MatchCall()


        If IsShowLabel = True Then
            显示ToolStripMenuItem.Text = "隐藏"
        Else
            显示ToolStripMenuItem.Text = "显示"
        End If
    End Sub

#Region "加载窗体 画背景和坐标轴"
    ''' <summary>
    ''' Draws vertical grid lines from X_Start every X_Step below MaxX, and horizontal lines from
    ''' Y_left_Start every Y_Left_Step below MaxYLeft; the right axis adds none. With X_Start 0,
    ''' X_Step 25, MaxX 100 and Zoom_X 4, lines fall at pixels 0, 100, 200 and 300. Both steps must
    ''' be positive for the loops to end.
    ''' </summary>
    Private Sub DrawGrid(ByRef g As Graphics)
        If IsShowGrid = True Then
            Dim xs As Double = X_Start
            Dim x, y As Integer
            y = Bit_Line.Height
            While xs < MaxX
                x = (xs - MinX) * Zoom_X
                g.DrawLine(GridPen, x, 0, x, y)
                xs += X_Step
            End While
            xs = Y_left_Start
            x = Bit_Line.Width
            y = Bit_Line.Height
            While xs < MaxYLeft
                'y方向和Y轴方向反向
                y = Bit_Line.Height - (xs - MinYLeft) * Zoom_Y_Left
                g.DrawLine(GridPen, 0, y, x, y)
                xs += Y_Left_Step
            End While
        End If
    End Sub
    ''' <summary>
    ''' Installs a placeholder image, sets default axis ranges (x 0..100 step 25, left y 0..20 step
    ''' 5) and flags, and fills the axis texts and title only when they are empty, so values already
    ''' assigned are kept. It then sizes the plot, draws the axes and shows the result.
    ''' </summary>
    Private Sub LoadInfo()
        ' P_Main.Image must exist before GetBitSize, which calls Graphics.FromImage on it to
        ' measure text.
        P_Main.Image = New Bitmap(10I, 10I)
        Dim g As Graphics = Graphics.FromImage(P_Main.Image)
        g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality  '设置合成图像的呈现质量
        g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBilinear '双线性插值算法
        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality '抗锯齿

        g.DrawRectangle(Pens.Black, 1, 1, (Me.Width - 2I), (Me.Height - 1I))
        ' Grid lines use a dash pattern of 1, 2 and 1 pen widths.
        GridPen.DashPattern = New Single() {1, 2, 1}
        MinX = 0
        MaxX = 100.0
        X_Step = 25.0
        X_Start = 0
        MaxYLeft = 20.0
        MinYLeft = 0
        Y_left_Start = 0
        Y_Left_Step = 5.0
        If Me.Axis_X_Text = "" Then Me.Axis_X_Text = "Time(s)"
        If Me.Axis_Y_Left_Text = "" Then Me.Axis_Y_Left_Text = "Pressure(MPa)"
        If Me.Title = "" Then Me.Title = "P-T"
        Me.IsDoubleYAxis = False
        Me.IsShowLeftYAxis = True
        Me.IsShowXAxis = True
        Me.IsLine = False
        Me.IsShowGrid = True
        Me.AxisBackColor = Color.White
        Me.DrawBackColor = Color.White
        Call GetBitSize()

        Call DrawAxis()

        Call UpData()
    End Sub
    Private Sub Obj_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Double-buffered user painting is enabled before LoadInfo produces the first image.
        Me.SetStyle(ControlStyles.DoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
        '将pallte设置为Doublebuffer
        Me.UpdateStyles()

        Call LoadInfo()
    End Sub

    ''' <summary>
    ''' Computes the left margin (Bit_Draw_x), top margin (Bit_Draw_y), plot width and height, and
    ''' the pixels-per-unit Zoom factors from the control size, fonts, labels and axis ranges.
    ''' </summary>
    Public Sub GetBitSize()

        Dim s As SizeF
        Dim v As Double
        Dim g As Graphics = Graphics.FromImage(Me.P_Main.Image)


        g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality  '设置合成图像的呈现质量
        g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBilinear '双线性插值算法
        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality '抗锯齿

        s = g.MeasureString("0.25", AxisValueFont)
        ' Half the height of a sample value label is stored in DrawYAxisValueHeight.
        DrawYAxisValueHeight = s.Height \ 2
        ' The left margin fits the wider of two labels: one step below Y_left_Start, and the first
        ' step value not below MaxYLeft. With start 0, step 5 and max 20, the labels are -5 and
        ' 20, since v runs 5, 10, 15, 20.
        v = Y_left_Start - Y_Left_Step
        s = g.MeasureString(GetValueStr(v), AxisValueFont)
        v = Y_left_Start + Y_Left_Step
        While v < MaxYLeft
            v += Y_Left_Step
        End While
        Bit_Draw_x = s.Width
        s = g.MeasureString(GetValueStr(v), AxisValueFont)

        If s.Width > Bit_Draw_x Then Bit_Draw_x = s.Width

        ' Pads the widest label by 5 + Axis_Long_Line + 2 pixels.
        Bit_Draw_x += 5I + Axis_Long_Line + 2I
        ' The left axis title is measured by its text height, which is the width it takes up
        ' beside the axis.
        If Me.IsShowLeftYAxis = True Then
            Bit_Draw_x += 5I
            s = g.MeasureString(Axis_Y_Left_Text, AxisTextFont)
            Bit_Draw_x += s.Height
        End If

        ' The top margin is 10 pixels, plus the title height and 5 more when a title is set.
        Bit_Draw_y = 10I
        If Title <> "" Then
            s = g.MeasureString(Title, TitleFont)
            Bit_Draw_y += (5! + s.Height)
        End If
        'draw X by IsDoubleYAxis
        If Me.IsDoubleYAxis = True Then
            ' The right margin is measured like the left one, from the right axis start, step and
            ' maximum. DrawRightYAxis_x is set only when Axis_Y_Right_Text is not empty.
            v = Y_Right_Start - Y_Right_Step
            s = g.MeasureString(GetValueStr(v), AxisValueFont)
            Bit_Draw_w = s.Width
            v = Y_Right_Start + Y_Right_Step
            While v < MaxYRight
                v += Y_Right_Step
            End While
            s = g.MeasureString(GetValueStr(v), AxisValueFont)
            If s.Width > Bit_Draw_w Then Bit_Draw_w = s.Width
            Bit_Draw_w += (5I + Axis_Long_Line + 2I)
            If Axis_Y_Right_Text <> "" Then
                Bit_Draw_w += 5I
                s = g.MeasureString(Axis_Y_Left_Text, AxisTextFont)
                Bit_Draw_w += s.Height

                DrawRightYAxis_x = Me.Width - 5I - s.Height
            End If
            ' Bit_Draw_w holds the right margin until here and then becomes the plot width; a
            ' single-axis chart reserves 20 pixels on the right.
            Bit_Draw_w = Me.Width - Bit_Draw_x - Bit_Draw_w
        Else
            Bit_Draw_w = Me.Width - Bit_Draw_x - 20I
        End If

        ' The Bitmap constructor rejects a zero width, so the width is clamped to at least 1.
        If Bit_Draw_w < 1 Then
            Bit_Draw_w = 1
        End If

        s = g.MeasureString("1", AxisValueFont)
        ' The bottom margin covers one value label plus 10 + Axis_Long_Line + 2 pixels, and the x
        ' axis title plus 10 when it is shown.
        Bit_Draw_h = s.Height + 10! + Axis_Long_Line + 2!

        If Me.IsShowXAxis = True Then
            s = g.MeasureString(Axis_X_Text, AxisTextFont)
            Bit_Draw_h += (10! + s.Height)
            DrawXAxis_y = Me.Height - s.Height - 10!
        End If
        ' Converts the top and bottom margins into the plot height.
        Bit_Draw_h = Me.Height - Bit_Draw_h - Bit_Draw_y

        If Bit_Draw_h < 1 Then Bit_Draw_h = 1

        ' Zoom_X is pixels per data unit, e.g. a 400-pixel width over 0..100 gives 4; an empty
        ' range uses 1 to avoid dividing by zero.
        If MaxX = MinX Then
            Zoom_X = 1
        Else
            Zoom_X = Bit_Draw_w / (MaxX - MinX)
        End If

        If MaxYLeft = MinYLeft Then
            Zoom_Y_Left = 1
        Else
            Zoom_Y_Left = Bit_Draw_h / (MaxYLeft - MinYLeft)
        End If

        ' Zoom_Y_Right is recomputed only in double-axis mode and otherwise keeps its last value.
        If IsDoubleYAxis = True Then
            If MaxYRight = MinYRight Then
                Zoom_Y_Right = 1
            Else
                Zoom_Y_Right = Bit_Draw_h / (MaxYRight - MinYRight)
            End If
        End If
    End Sub

#End Region

    Private Sub Obj_MouseMove(sender As Object, e As MouseEventArgs) Handles P_Main.MouseMove
        ' With no first line, no data is loaded and mouse movement is ignored.
        If Lines(0) Is Nothing Then Exit Sub

        ' Application.DoEvents inside the cases can dispatch another MouseMove before this one
        ' ends; IsRun makes such nested calls return at once.
        If IsRun = True Then Exit Sub

        IsRun = True

        ' MouseType selects the drag action: panning, zooming, selection edges, moving a line, or
        ' the value readout.
        Select Case MouseType
            Case 1 '移动坐标轴X
                ' Work runs only when ZoomTime milliseconds of Environment.TickCount have passed
                ' since the last handled event, so fast mouse movement does not redraw on every
                ' event.
                If Environment.TickCount - SystemTime >= ZoomTime Then
                    Application.DoEvents()
                    Call MoveX()
                    SystemTime = Environment.TickCount
                End If

            Case 2  '移动坐标轴Y
                If Environment.TickCount - SystemTime >= ZoomTime Then
                    Application.DoEvents()
                    Call MoveY(MaxYLeft, MinYLeft, Zoom_Y_Left, Y_left_Start, Y_Left_Step)
                    SystemTime = Environment.TickCount
                End If

            Case 4 '移动右坐标Y轴
                If Environment.TickCount - SystemTime >= ZoomTime Then
                    Application.DoEvents()
                    Call MoveY(MaxYRight, MinYRight, Zoom_Y_Right, Y_Right_Start, Y_Right_Step)
                    SystemTime = Environment.TickCount
                End If

            Case 8 '缩放坐标轴X
                If Environment.TickCount - SystemTime >= ZoomTime Then
                    Application.DoEvents()
                    Dim x As Integer = e.X
                    Call ZoomX(x)
                    SystemTime = Environment.TickCount
                End If
            Case 16  '缩放坐标轴Y(Left)
                If Environment.TickCount - SystemTime >= ZoomTime Then
                    Application.DoEvents()
                    Dim y As Integer = e.Y
                    Call ZoomY(y, MaxYLeft, MinYLeft, Zoom_Y_Left, Y_left_Start, Y_Left_Step)
                    SystemTime = Environment.TickCount
                End If

            Case 32 '缩放坐标轴Y(Right)
                If Environment.TickCount - SystemTime >= ZoomTime Then
                    Application.DoEvents()
                    Dim y As Integer = e.Y
                    Call ZoomY(y, MaxYRight, MinYRight, Zoom_Y_Right, Y_Right_Start, Y_Right_Step)
                    SystemTime = Environment.TickCount
                End If
            Case 64 '选择区域A
                ' Selection edges use a 1 ms threshold, so they follow almost every event.
                If Environment.TickCount - SystemTime >= 1I Then
                    Application.DoEvents()
                    Dim x As Integer

                    ' Mouse_xy is added to the screen X. Positions outside 0..image width are
                    ' ignored, and IsRun is cleared before this early exit so later events are not
                    ' blocked.
                    x = Control.MousePosition.X + Mouse_xy
                    If x < 0 Or x > Me.P_Main.Image.Width Then
                        IsRun = False
                        Exit Sub
                    End If
                    ' Pixel to data is x / Zoom_X + MinX; with Zoom_X 4 and MinX 0, pixel 100
                    ' stores A = 25 and i = 100.
                    Me.SelectArea(SelectIndex).A = (x / Zoom_X) + MinX
                    Me.SelectArea(SelectIndex).i = x
                    Call DrawSelect()
                    Call UpData()

                    SystemTime = Environment.TickCount
                End If
            Case 128 '选择区域B
                If Environment.TickCount - SystemTime >= 1I Then
                    Application.DoEvents()
                    Dim x As Integer

                    x = Control.MousePosition.X + Mouse_xy
                    If x < 0 Or x > Me.P_Main.Image.Width Then
                        IsRun = False
                        Exit Sub
                    End If
                    Me.SelectArea(SelectIndex).B = (x / Zoom_X) + MinX
                    Me.SelectArea(SelectIndex).j = x
                    Call DrawSelect()
                    Call UpData()

                    SystemTime = Environment.TickCount
                End If
            Case 132 '移动线段Line X
                If Environment.TickCount - SystemTime >= ZoomTime Then
                    Application.DoEvents()
                    Call MoveLine_X()
                    SystemTime = Environment.TickCount
                End If
            Case 134 '移动线段Line Y
                If Environment.TickCount - SystemTime >= ZoomTime Then
                    Application.DoEvents()
                    Call MoveLine_Y()
                    SystemTime = Environment.TickCount
                End If
            Case 81 '数值显示
                ' The readout refreshes at most every 84 ms. Exceptions from DispValue are
                ' swallowed, so IsRun is still cleared at the end.
                If Environment.TickCount - SystemTime >= 84I Then
                    Application.DoEvents()
                    Try
                        Call DispValue()
                    Catch ex As Exception

                    End Try

                    SystemTime = Environment.TickCount
                End If
        End Select

        IsRun = False
    End Sub

#Region "数值显示"
    ''' <summary>
    ''' Linear interpolation through (x0,y0) and (x1,y1); e.g. (0,0), (10,20) and x 5 give slope 2
    ''' and result 10. When the x values differ by less than 1E-12, which includes the same point
    ''' passed twice, it returns the mean of y0 and y1.
    ''' </summary>
    Private Function getInterV(x0 As Double, x1 As Double, y0 As Double, y1 As Double, x As Double) As Double
        Dim k As Double = x0 - x1
        If Math.Abs(k) < 1E-12 Then
            Return (y0 + y1) / 2.0
        End If
        k = (y0 - y1) / k
        Return k * (x - x0) + y0
    End Function
    ''' <summary>
    ''' Finds neighbours i0 and i1 around v in an ascending or descending array, detected by
    ''' comparing the first and last elements, and returns True on every path. Values beyond either
    ''' end set both indices to that end.
    ''' </summary>
    Private Function FindRecentlyIndex(ByRef x() As Double, v As Double, ByRef i0 As Integer, ByRef i1 As Integer) As Boolean
        '使用二分法查找最接近的点  index[i0] <=value<= index[i1]
        Dim m As Integer
        Dim v1 As Integer = 0
        Dim v2 As Integer = x.Length - 1
        ' A one-element array yields index 0 for both neighbours.
        If v2 = 0 Then
            i0 = 0
            i1 = 0
            Return True
        End If

        If x(0) < x(v2) Then
            If v < x(0) Then
                i0 = 0
                i1 = 0
                Return True
            End If
            If v > x(v2) Then
                i0 = v2
                i1 = v2
                Return True
            End If

            ' Binary search halves the window until at most 8 elements remain, keeping v between
            ' x(v1) and x(v2).
            While (v1 + 8I < v2)
                m = (v1 + v2) / 2.0
                If x(m) < v Then
                    v1 = m
                Else
                    v2 = m
                End If
            End While
            ' A linear scan then finds the first element greater than v. For x = {0,1,2,3} and v =
            ' 1.5, it stops at v1 = 2, giving i0 = 1 and i1 = 2.
            While (v1 < v2)
                If x(v1) > v Then
                    Exit While
                End If
                v1 += 1
            End While
            If v1 = 0I Then
                i0 = 0
                i1 = 1
                Return True
            End If

            i0 = v1 - 1I
            i1 = v1
            Return True
        Else

            ' Mirror of the ascending branch for a descending array, with every comparison
            ' reversed.
            If v > x(0) Then
                i0 = 0
                i1 = 0
                Return True
            End If

            If v < x(v2) Then
                i0 = v2
                i1 = v2
                Return True
            End If

            While (v1 + 8I < v2)
                m = (v1 + v2) / 2.0
                If x(m) > v Then
                    v1 = m
                Else
                    v2 = m
                End If
            End While
            While (v1 < v2)
                If x(v1) < v Then
                    Exit While
                End If
                v1 += 1
            End While
            If v1 = 0I Then
                i0 = 0
                i1 = 1
                Return True
            End If
            i0 = v1 - 1I
            i1 = v1
            Return True
        End If
    End Function
    ''' <summary>
    ''' Shows the x value under the cursor and each listed line's interpolated y in the list view,
    ''' draws a vertical cursor line on a fresh copy of bitCopy, and makes that copy P_Main's image.
    ''' </summary>
    Private Sub DispValue()
        ' Without the value form there is nowhere to show values, so FreeObjForm runs and nothing
        ' is drawn.
        If Me.formObj Is Nothing Then
            Call FreeObjForm()
            Exit Sub
        End If
        ' The list view is taken as the first control of formObj; row 0 holds x and each later row
        ' holds one line.
        Dim lv As ListView = Me.formObj.Controls(0I)

        Dim g As Graphics
        Dim p As Point = Me.P_Main.PointToClient(Control.MousePosition)

        ' Each call starts from bitCopy, so the previous cursor line is never carried over.
        Dim bit As New Bitmap(Me.bitCopy)
        ' Outside the plot's horizontal span, the values are blanked and the clean copy still
        ' replaces the image, which removes the old cursor line.
        If p.X < Me.Bit_Draw_x Or p.X > (Me.Bit_Draw_x + Me.Bit_Draw_w) Then
            Dim li As ListViewItem
            For Each li In lv.Items
                li.SubItems(1I).Text = ""
            Next
        Else
            g = Graphics.FromImage(bit)
            g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality  '设置合成图像的呈现质量
            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBilinear '双线性插值算法
            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality '抗锯齿

            ' Pixel to data x: with Bit_Draw_x 60, Zoom_X 4 and MinX 0, p.X 160 gives 25.
            Dim vx As Double = ((p.X - Bit_Draw_x) / Zoom_X) + MinX
            lv.Items(0I).SubItems(1I).Text = GetFormatStr(vx, Axis_X_Format)
            For i As Integer = 1I To lv.Items.Count - 1I
                ' Column 2 holds the line's index into Lines as text.
                Dim l As ClassLine = Lines(lv.Items(i).SubItems(2I).Text)
                Dim I0 As Integer, i1 As Integer

                If FindRecentlyIndex(l.x, vx, I0, i1) = False Then
                    lv.Items(i).SubItems(1I).Text = ""
                Else
                    lv.Items(i).SubItems(1I).Text = getInterV(l.x(I0), l.x(i1), l.y(I0), l.y(i1), vx).ToString
                End If
            Next
            g.DrawLine(Me.valueLinePen, p.X, Me.Bit_Draw_y, p.X, Me.Bit_Draw_y + Me.Bit_Draw_h)
            g.Save()
            g.Dispose()
        End If
        ' The old image is disposed before the new bitmap is assigned.
        Me.P_Main.Image.Dispose()
        Me.P_Main.Image = bit
    End Sub
#End Region

#Region "移动线"
    ''' <summary>
    ''' Turns the screen X, less Mouse_xy, into a drag distance; IsTrue makes MoveLine_X_Call place
    ''' the line relative to MouseMin instead of shifting it by d.
    ''' </summary>
    Private Sub MoveLine_X()
        Dim d As Integer = Control.MousePosition.X - Me.Mouse_xy
        Dim IsTrue As Boolean
        IsTrue = True
        Call MoveLine_X_Call(d, IsTrue)
    End Sub
    ''' <summary>
    ''' Shifts every x of MoveXY_Line by dl in place, recomputes the visible index ranges for the
    ''' current DrawType, redraws, and refreshes any selection.
    ''' </summary>
    Private Sub MoveLine_X_Call(ByVal d As Integer, ByRef IsTrue As Boolean)

        Dim dl As Double
        Dim j As Integer

        If d = 0 Then Exit Sub

        ' With IsTrue, dl moves the first point to MouseMin + d / Zoom_X; e.g. Zoom_X 4, d 40,
        ' MouseMin 10 and x(0) 12 give dl = 8. Otherwise d is a plain pixel shift.
        If IsTrue Then
            dl = d / Zoom_X + MouseMin - MoveXY_Line.x(0)
        Else
            dl = d / Zoom_X
        End If

        If dl = 0 Then Exit Sub

        For i As Integer = 0I To MoveXY_Line.x.Length - 1I
            MoveXY_Line.x(i) += dl
        Next

        Select Case Me.DrawType
            Case 0
                ' With a shared x axis, the range is found on Lines(0) and copied to every line. j
                ' is the last usable index: TimeAddIndex - 1 when TimeAddLong is nonzero,
                ' otherwise the end of the array.
                If Me.X_IsSame = True Then
                    If TimeAddLong <> 0I Then
                        j = TimeAddIndex - 1
                    Else
                        j = Lines(0I).x.Length - 1
                    End If

                    If Me.X_Is_Incremental = True Then
                        Call FindIndex(Me.Lines(0I).x, MaxX, MinX, Me.Lines(0I).StartIndex, Me.Lines(0I).EndIndex)
                    Else
                        Call FindIndexNoAdd(Me.Lines(0I).x, MaxX, MinX, Me.Lines(0I).StartIndex, Me.Lines(0I).EndIndex)
                    End If

                    ' The range grows by one point on each side, within 0..j, so segments that
                    ' cross the plot edges are still drawn.
                    If Me.Lines(0I).StartIndex > 0I Then Me.Lines(0I).StartIndex -= 1I
                    If Me.Lines(0I).EndIndex < j Then Me.Lines(0I).EndIndex += 1I

                    For Each l As ClassLine In Me.Lines
                        l.StartIndex = Me.Lines(0I).StartIndex
                        l.EndIndex = Me.Lines(0I).EndIndex
                    Next

                    Call DrawAxis()
                    Call DrawLine_Same()
                Else
                    ' Without a shared x axis, each line gets its own range, widened the same way
                    ' within its array bounds.
                    For Each l As ClassLine In Me.Lines
                        If l.X_Is_Incremental = True Then
                            Call FindIndex(l.x, MaxX, MinX, l.StartIndex, l.EndIndex)
                        Else
                            Call FindIndexNoAdd(l.x, MaxX, MinX, l.StartIndex, l.EndIndex)
                        End If

                        If l.StartIndex > 0I Then l.StartIndex -= 1I
                        If l.EndIndex < l.x.Length - 1 Then l.EndIndex += 1I
                    Next

                    Call DrawAxis()
                    Call DrawLine()
                End If
            ' DrawType 1 draws open groups and DrawType 2 closed polygons through DrawMulLines.
            Case 1

                Call DrawAxis()
                Call DrawMulLines(False)
            Case 2

                Call DrawAxis()
                Call DrawMulLines(True)
        End Select

        ' Selection pixels and drawing are recomputed because the axis mapping may have changed.
        If IsSelectArea = True Then
            Call SelectIJ()
            Call DrawSelect()
        End If

        Call UpData()
    End Sub
    Private Sub MoveLine_Y()
        ' Screen Y grows downward, so the difference is reversed to make an upward drag positive.
        Dim d As Integer = Me.Mouse_xy - Control.MousePosition.Y
        Dim IsTrue As Boolean
        IsTrue = True
        Call MoveLine_Y_Call(d, IsTrue)
    End Sub
    ''' <summary>
    ''' Shifts every y of MoveXY_Line by d converted with its own axis's zoom, then redraws.
    ''' </summary>
    Private Sub MoveLine_Y_Call(ByVal d As Integer, ByRef IsTrue As Boolean)
        Dim dl As Double

        If d = 0 Then Exit Sub

        If MoveXY_Line.YAxisIsLeft = True Then
            dl = d / Zoom_Y_Left
        Else
            dl = d / Zoom_Y_Right
        End If
        ' With IsTrue, the shift is offset so the first point lands at MouseMin plus the drag
        ' distance, as in the X case.
        If IsTrue = True Then
            dl += (MouseMin - MoveXY_Line.y(0))
        End If

        For i As Integer = 0I To MoveXY_Line.y.Length - 1I
            MoveXY_Line.y(i) += dl
        Next

        ' Redraws only when the line or its data points are visible.
        If MoveXY_Line.IsShowLine = True Or MoveXY_Line.IsShowDataPoint = True Then
            Call AllCall()
            If IsSelectArea = True Then Call DrawSelect()
            Call UpData()
        End If
    End Sub
#End Region
End Class
