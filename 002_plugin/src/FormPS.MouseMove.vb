' Redraws a live preview over the image while the mouse moves, with one branch for each editing
' mode held in DrawType. Most branches follow the same path. They throttle to one redraw per 32 ms
' using TimeLong, then shift the cursor into bitmap coordinates. Next they copy the clean base
' bitmap bit0, draw red guide lines and the shape in progress on the copy, and swap the copy into
' PictureBox_PS. Anchors and vertices placed by clicks arrive through shared fields such as
' Line_x, Select_x1, Select_P and LinePoint, where -1 marks a point not yet placed.
' Image_Is_From_Layer decides whether the image being replaced may be disposed.
Imports System.IO, TalteVio.ClassImage, System.Text, System.Xml, System.Math, Microsoft.VisualBasic, System.Runtime.CompilerServices, System.Runtime.InteropServices, System.Threading

Partial Public Class FormPS
    Inherits Form

    ''' <summary>
    ''' Mouse_x and Mouse_y are form-level fields, not locals. Most branches overwrite them with the
    ''' shifted cursor position before any edge check, so they keep the latest position even when no
    ''' frame is drawn. Branch 4 reads them instead, as an offset.
    ''' </summary>
    Private Sub PictureBox_PS_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox_PS.MouseMove
        ' Each Case number matches a DrawType value. A value with no Case here, and Case 5, do
        ' nothing on mouse move.
        Select Case DrawType
            Case 1 '自由选择
                ' TickCount counts milliseconds, so at most one preview is built about every 32
                ' ms, roughly 30 frames a second. TimeLong is reset only after a frame is actually
                ' produced. When a move is rejected by the edge check, the next move is therefore
                ' not throttled.
                If Environment.TickCount - TimeLong > 32 Then
                    ' The 4-pixel shift maps control coordinates to bitmap coordinates. For
                    ' example, a cursor at e.X=104, e.Y=54 gives pixel (100, 50).
                    Mouse_x = e.X - 4: Mouse_y = e.Y - 4
                    ' Both coordinates must be strictly positive, so moves over row 0, column 0 or
                    ' the left and top margin draw nothing. VB's And evaluates both operands.
                    If Mouse_x > 0 And Mouse_y > 0 Then
                        ' The pixel under the cursor is sampled only inside the bitmap. The
                        ' button's background then shows its colour. Outside the bitmap the button
                        ' keeps its last colour, but the crosshair is still drawn.
                        If Mouse_x < bit0.Width And Mouse_y < bit0.Height Then Button_Color.BackColor = bit0.GetPixel(Mouse_x, Mouse_y)
                        ' Previews are always drawn on a fresh copy of bit0, so each frame erases
                        ' the previous overlay and bit0 itself is never marked.
                        Dim bit1 As Bitmap = New Bitmap(bit0)
                        Dim g1 As Graphics = Graphics.FromImage(bit1)
                        ' The 20-pixel crosshair is centred on the cursor, unlike the full-width
                        ' guide lines of the other branches.
                        SetHQForGraph(g1)
                        g1.DrawLine(Pens.Red, Mouse_x - 10, Mouse_y, Mouse_x + 10, Mouse_y)
                        g1.DrawLine(Pens.Red, Mouse_x, Mouse_y - 10, Mouse_x, Mouse_y + 10)
                        g1.Dispose()
                        ' When the displayed image came from a layer, it must not be disposed
                        ' here. Once a preview has been shown, the flag is cleared, so each later
                        ' frame disposes only the previous preview bitmap. GC.Collect then forces
                        ' the freed bitmap memory to be reclaimed.
                        If Not Image_Is_From_Layer Then
                            PictureBox_PS.Image.Dispose()
                            GC.Collect()
                        End If
                        ' The old image is disposed before the new one is assigned, and the flag
                        ' is cleared after it. Swapping these steps would dispose the bitmap just
                        ' shown.
                        PictureBox_PS.Image = bit1
                        Image_Is_From_Layer = False
                        TimeLong = Environment.TickCount
                    End If
                End If
            ' Rubber-band rectangle: guides span the whole bitmap, and a rectangle is added once
            ' the anchor Select_x1/Select_y1 is set.
            Case 2 '矩形选择
                If Environment.TickCount - TimeLong > 32 Then
                    Mouse_x = e.X - 4 : Mouse_y = e.Y - 4
                    If Mouse_x > 0 And Mouse_y > 0 Then
                        Dim bit1 As Bitmap = New Bitmap(bit0)
                        Dim g1 As Graphics = Graphics.FromImage(bit1)
                        SetHQForGraph(g1)
                        g1.DrawLine(Pens.Red, 0, Mouse_y, bit0.Width, Mouse_y)
                        g1.DrawLine(Pens.Red, Mouse_x, 0, Mouse_x, bit0.Height)
                        ' Select_x1 = -1 means no anchor has been clicked yet, so only the guide
                        ' lines are shown.
                        If Select_x1 <> -1 Then
                            ' Min and Abs normalise the corners so dragging in any direction
                            ' works. For example, anchor (50, 80) and cursor (20, 100) give x=20,
                            ' y=80, width=30, height=20.
                            g1.DrawRectangle(SelectLine, Math.Min(Select_x1, Mouse_x), Math.Min(Select_y1, Mouse_y), Math.Abs(Mouse_x - Select_x1), Math.Abs(Mouse_y - Select_y1))
                        End If
                        g1.Dispose()
                        If Not Image_Is_From_Layer Then
                            PictureBox_PS.Image.Dispose()
                            GC.Collect()
                        End If
                        PictureBox_PS.Image = bit1
                        Image_Is_From_Layer = False
                        TimeLong = Environment.TickCount
                    End If
                End If
            ' Polygon selection: the last entry of Select_P is the floating vertex that follows
            ' the cursor, and the earlier entries are fixed vertices.
            Case 3 '多边形选择
                If Environment.TickCount - TimeLong > 32 Then
                    Mouse_x = e.X - 4 : Mouse_y = e.Y - 4
                    If Mouse_x > 0 And Mouse_y > 0 Then
                        Dim bit1 As Bitmap = New Bitmap(bit0)
                        Dim g1 As Graphics = Graphics.FromImage(bit1)
                        SetHQForGraph(g1)
                        g1.DrawLine(Pens.Red, 0, Mouse_y, bit0.Width, Mouse_y)
                        g1.DrawLine(Pens.Red, Mouse_x, 0, Mouse_x, bit0.Height)
                        ' With three or more entries the floating vertex is moved to the cursor
                        ' and the closed polygon is drawn. With exactly two, the line runs from
                        ' the first point to the cursor. With fewer, only the guides appear.
                        If Select_P.Length > 2 Then
                            Select_P(Select_P.Length - 1).X = Mouse_x
                            Select_P(Select_P.Length - 1).Y = Mouse_y
                            g1.DrawPolygon(SelectLine, Select_P)
                        ElseIf Select_P.Length = 2 Then
                            g1.DrawLine(SelectLine, Select_P(0).X, Select_P(0).Y, Mouse_x, Mouse_y)
                        End If
                        g1.Dispose()
                        If Not Image_Is_From_Layer Then
                            PictureBox_PS.Image.Dispose()
                            GC.Collect()
                        End If
                        PictureBox_PS.Image = bit1
                        Image_Is_From_Layer = False
                        TimeLong = Environment.TickCount
                    End If
                End If
            ' Moving a layer works in screen coordinates from Control.MousePosition rather than e.
            ' Mouse_x and Mouse_y are subtracted as an offset here, so in this mode they must hold
            ' that offset, not a bitmap pixel.
            Case 4 '移动图层
                If Environment.TickCount - TimeLong > 32 Then
                    ' For example, a screen cursor at X=500 with Mouse_x=120 places the layer's
                    ' left edge at 380.
                    Layer(SelectLayerIndex).Left_x = Control.MousePosition.X - Mouse_x
                    Layer(SelectLayerIndex).Top_y = Control.MousePosition.Y - Mouse_y
                    ' NewDraw recomposes the picture from the layers, so this branch does no
                    ' bitmap copy or swap of its own. IsChange records that the document has been
                    ' modified.
                    NewDraw()
                    IsChange = True
                    TimeLong = Environment.TickCount
                End If
            ' Affine transform mode does nothing on mouse move.
            Case 5 '仿射变换
            ' Straight line from the anchor Line_x/Line_y to the cursor, optionally constrained to
            ' the direction stored in drawLineAngle and drawLinek.
            Case 6 '直线
                If Environment.TickCount - TimeLong > 32 Then
                    Mouse_x = e.X - 4 : Mouse_y = e.Y - 4
                    ' An angle below -4 radians lies outside [-π, π], so such a value acts as a
                    ' "no constraint" marker. With no anchor (Line_x = -1) the raw cursor position
                    ' is also kept.
                    If Line_x = -1 Or drawLineAngle < -4 Then '第一次选择点的时候，该参数为-1
                        Mouse_y = e.Y - 4
                    ElseIf Abs(drawLineAngle) <= PI / 4 Or Abs(drawLineAngle) >= PI * 3 / 4 Then 'PI/4=45度
                        ' For example, anchor (100, 100), drawLinek=0.5 and cursor x=140 give y =
                        ' 0.5*40 + 100 = 120.
                        Mouse_y = drawLinek * (Mouse_x - Line_x) + Line_y
                    Else
                        ' For nearer-vertical directions the roles swap: x is computed from y,
                        ' with drawLinek applied to the y distance.
                        Mouse_x = drawLinek * (Mouse_y - Line_y) + Line_x
                    End If
                    If Mouse_x > 0 And Mouse_y > 0 Then
                        Dim bit1 As Bitmap = New Bitmap(bit0)
                        Dim g1 As Graphics = Graphics.FromImage(bit1)
                        SetHQForGraph(g1)
                        g1.DrawLine(Pens.Red, 0, Mouse_y, bit0.Width, Mouse_y)
                        g1.DrawLine(Pens.Red, Mouse_x, 0, Mouse_x, bit0.Height)
                        '以上是画辅助线
                        If Line_x <> -1 Then g1.DrawLine(DrawLineColor, Mouse_x, Mouse_y, Line_x, Line_y)
                        g1.Dispose()
                        If Not Image_Is_From_Layer Then
                            PictureBox_PS.Image.Dispose()
                            GC.Collect()
                        End If
                        PictureBox_PS.Image = bit1
                        Image_Is_From_Layer = False
                        TimeLong = Environment.TickCount
                    End If
                End If
            ' Polyline: as in polygon selection, the last LinePoint entry is the floating vertex
            ' and is moved to the cursor on every frame.
            Case 7 '折线
                If Environment.TickCount - TimeLong > 32 Then
                    Mouse_x = e.X - 4 : Mouse_y = e.Y - 4
                    If Mouse_x > 0 And Mouse_y > 0 Then
                        Dim bit1 As Bitmap = New Bitmap(bit0)
                        Dim g1 As Graphics = Graphics.FromImage(bit1)
                        SetHQForGraph(g1)
                        g1.DrawLine(Pens.Red, 0, Mouse_y, bit0.Width, Mouse_y)
                        g1.DrawLine(Pens.Red, Mouse_x, 0, Mouse_x, bit0.Height)
                        LinePoint(LinePoint.Length - 1).X = Mouse_x
                        LinePoint(LinePoint.Length - 1).Y = Mouse_y
                        ' A closed shape needs at least three points to form a polygon, filled
                        ' with DrawLineFill or outlined with DrawLineColor. With two points, a
                        ' single open segment is shown instead.
                        If Line_IsClose Then
                            If LinePoint.Length > 2 Then
                                If Line_Is_Fill Then '封闭内填充
                                    g1.FillPolygon(DrawLineFill, LinePoint)
                                Else
                                    g1.DrawPolygon(DrawLineColor, LinePoint)
                                End If
                            ElseIf LinePoint.Length > 1 Then
                                g1.DrawLines(DrawLineColor, LinePoint)
                            End If
                        Else
                            ' An open polyline needs at least two points for DrawLines, so a lone
                            ' floating point draws only the guides.
                            If LinePoint.Length > 1 Then
                                g1.DrawLines(DrawLineColor, LinePoint)
                            End If
                        End If
                        g1.Dispose()
                        If Not Image_Is_From_Layer Then
                            PictureBox_PS.Image.Dispose()
                            GC.Collect()
                        End If
                        PictureBox_PS.Image = bit1
                        Image_Is_From_Layer = False
                        TimeLong = Environment.TickCount
                    End If
                End If
            ' Brush mode only previews the guide cross. It has no edge check, so the guides follow
            ' the cursor even over the margin, where coordinates can be zero or negative.
            Case 8 '画笔
                If Environment.TickCount - TimeLong > 32 Then
                    Mouse_x = e.X - 4 : Mouse_y = e.Y - 4
                    Dim bit1 As Bitmap = New Bitmap(bit0)
                    Dim g1 As Graphics = Graphics.FromImage(bit1)
                    SetHQForGraph(g1)
                    g1.DrawLine(Pens.Red, 0, Mouse_y, bit0.Width, Mouse_y)
                    g1.DrawLine(Pens.Red, Mouse_x, 0, Mouse_x, bit0.Height)
                    g1.Dispose()
                    If Not Image_Is_From_Layer Then
                        PictureBox_PS.Image.Dispose()
                        GC.Collect()
                    End If
                    PictureBox_PS.Image = bit1
                    Image_Is_From_Layer = False
                    ' The form caption shows the shifted bitmap coordinates, for example "100,50".
                    Me.Text = Mouse_x.ToString + "," + Mouse_y.ToString
                    TimeLong = Environment.TickCount
                End If
            ' Cardinal-spline curve: the last LinePoint entry follows the cursor as in the
            ' polyline branch.
            Case 9 '曲线
                If Environment.TickCount - TimeLong > 32 Then
                    Mouse_x = e.X - 4 : Mouse_y = e.Y - 4
                    If Mouse_x > 0 And Mouse_y > 0 Then
                        Dim bit1 As Bitmap = New Bitmap(bit0)
                        Dim g1 As Graphics = Graphics.FromImage(bit1)
                        SetHQForGraph(g1)
                        g1.DrawLine(Pens.Red, 0, Mouse_y, bit0.Width, Mouse_y)
                        g1.DrawLine(Pens.Red, Mouse_x, 0, Mouse_x, bit0.Height)
                        LinePoint(LinePoint.Length - 1).X = Mouse_x
                        LinePoint(LinePoint.Length - 1).Y = Mouse_y
                        ' A closed curve with three or more points is filled or outlined through
                        ' all of them. Exactly two points are joined by a straight segment,
                        ' because a closed curve cannot be formed from two points.
                        If Curve_IsClose Then
                            If LinePoint.Length > 2 Then
                                If Line_Is_Fill Then '封闭内填充
                                    g1.FillClosedCurve(DrawLineFill, LinePoint)
                                Else
                                    g1.DrawClosedCurve(DrawLineColor, LinePoint)
                                End If
                            ElseIf LinePoint.Length = 2 Then
                                g1.DrawLines(DrawLineColor, LinePoint)
                            End If
                        Else
                            ' An open curve is drawn with DrawCurve through all points once at
                            ' least two exist.
                            If LinePoint.Length > 1 Then
                                g1.DrawCurve(DrawLineColor, LinePoint)
                            End If
                        End If
                        g1.Dispose()
                        If Not Image_Is_From_Layer Then
                            PictureBox_PS.Image.Dispose()
                            GC.Collect()
                        End If
                        PictureBox_PS.Image = bit1
                        Image_Is_From_Layer = False
                        TimeLong = Environment.TickCount
                    End If
                End If
            ' The two-point shape branches share one pattern. Line_x/Line_y is the first click,
            ' the cursor is the opposite point, and a helper draws the shape between them. While
            ' Line_x is -1, only guides are drawn.
            Case 10 '表格
                If Environment.TickCount - TimeLong > 32 Then
                    Mouse_x = e.X - 4 : Mouse_y = e.Y - 4
                    If Mouse_x > 0 And Mouse_y > 0 Then
                        Dim bit1 As Bitmap = New Bitmap(bit0)
                        Dim g1 As Graphics = Graphics.FromImage(bit1)
                        SetHQForGraph(g1)
                        g1.DrawLine(Pens.Red, 0, Mouse_y, bit0.Width, Mouse_y)
                        g1.DrawLine(Pens.Red, Mouse_x, 0, Mouse_x, bit0.Height)
                        ' DrawTable receives both corner points and DrawLineColor and draws the
                        ' table preview onto the copy.
                        If Line_x <> -1 Then DrawTable(g1, Line_x, Line_y, Mouse_x, Mouse_y, DrawLineColor)
                        g1.Dispose()
                        If Not Image_Is_From_Layer Then
                            PictureBox_PS.Image.Dispose()
                            GC.Collect()
                        End If
                        PictureBox_PS.Image = bit1
                        Image_Is_From_Layer = False
                        TimeLong = Environment.TickCount
                    End If
                End If
            ' Circle preview from the anchor to the cursor. The shape itself is drawn by
            ' DrawCircle from these two points.
            Case 11 '画圆
                If Environment.TickCount - TimeLong > 32 Then
                    Mouse_x = e.X - 4 : Mouse_y = e.Y - 4
                    If Mouse_x > 0 And Mouse_y > 0 Then
                        Dim bit1 As Bitmap = New Bitmap(bit0)
                        Dim g1 As Graphics = Graphics.FromImage(bit1)
                        SetHQForGraph(g1)
                        g1.DrawLine(Pens.Red, 0, Mouse_y, bit0.Width, Mouse_y)
                        g1.DrawLine(Pens.Red, Mouse_x, 0, Mouse_x, bit0.Height)
                        If Line_x <> -1 Then DrawCircle(g1, Line_x, Line_y, Mouse_x, Mouse_y, DrawLineColor)
                        g1.Dispose()
                        If Not Image_Is_From_Layer Then
                            PictureBox_PS.Image.Dispose()
                            GC.Collect()
                        End If
                        PictureBox_PS.Image = bit1
                        Image_Is_From_Layer = False
                        TimeLong = Environment.TickCount
                    End If
                End If
            ' Arrow preview from the anchor to the cursor. Arrow_Length and Arrow_Angle are passed
            ' through to Draw_Arrow, here with the final flag True.
            Case 12 '箭头
                If Environment.TickCount - TimeLong > 32 Then
                    Mouse_x = e.X - 4 : Mouse_y = e.Y - 4
                    If Mouse_x > 0 And Mouse_y > 0 Then
                        Dim bit1 As Bitmap = New Bitmap(bit0)
                        Dim g1 As Graphics = Graphics.FromImage(bit1)
                        SetHQForGraph(g1)
                        g1.DrawLine(Pens.Red, 0, Mouse_y, bit0.Width, Mouse_y)
                        g1.DrawLine(Pens.Red, Mouse_x, 0, Mouse_x, bit0.Height)
                        If Line_x <> -1 Then Draw_Arrow(g1, Line_x, Line_y, Mouse_x, Mouse_y, Arrow_Length, Arrow_Angle, DrawLineColor, True)
                        g1.Dispose()
                        If Not Image_Is_From_Layer Then
                            PictureBox_PS.Image.Dispose()
                            GC.Collect()
                        End If
                        PictureBox_PS.Image = bit1
                        Image_Is_From_Layer = False
                        TimeLong = Environment.TickCount
                    End If
                End If
            ' Diamond preview. DrawDiamond takes the two points first and the Graphics after them,
            ' unlike DrawTable and DrawCircle.
            Case 13 '菱形
                If Environment.TickCount - TimeLong > 32 Then
                    Mouse_x = e.X - 4 : Mouse_y = e.Y - 4
                    If Mouse_x > 0 And Mouse_y > 0 Then
                        Dim bit1 As Bitmap = New Bitmap(bit0)
                        Dim g1 As Graphics = Graphics.FromImage(bit1)
                        SetHQForGraph(g1)
                        g1.DrawLine(Pens.Red, 0, Mouse_y, bit0.Width, Mouse_y)
                        g1.DrawLine(Pens.Red, Mouse_x, 0, Mouse_x, bit0.Height)
                        If Line_x <> -1 Then DrawDiamond(Line_x, Line_y, Mouse_x, Mouse_y, g1, DrawLineColor)
                        g1.Dispose()
                        If Not Image_Is_From_Layer Then
                            PictureBox_PS.Image.Dispose()
                            GC.Collect()
                        End If
                        PictureBox_PS.Image = bit1
                        Image_Is_From_Layer = False
                        TimeLong = Environment.TickCount
                    End If
                End If
            ' Rectangle preview between the anchor and the cursor via DrawRecgent. No colour is
            ' passed to it.
            Case 14 '矩形
                If Environment.TickCount - TimeLong > 32 Then
                    Mouse_x = e.X - 4 : Mouse_y = e.Y - 4
                    If Mouse_x > 0 And Mouse_y > 0 Then
                        Dim bit1 As Bitmap = New Bitmap(bit0)
                        Dim g1 As Graphics = Graphics.FromImage(bit1)
                        SetHQForGraph(g1)
                        g1.DrawLine(Pens.Red, 0, Mouse_y, bit0.Width, Mouse_y)
                        g1.DrawLine(Pens.Red, Mouse_x, 0, Mouse_x, bit0.Height)
                        If Line_x <> -1 Then DrawRecgent(Line_x, Line_y, Mouse_x, Mouse_y, g1)
                        g1.Dispose()
                        If Not Image_Is_From_Layer Then
                            PictureBox_PS.Image.Dispose()
                            GC.Collect()
                        End If
                        PictureBox_PS.Image = bit1
                        Image_Is_From_Layer = False
                        TimeLong = Environment.TickCount
                    End If
                End If
            ' Pie: three clicks fill LinePoint(0), (1) and (2) in order, with -1 in X marking a
            ' slot still empty. The preview runs only while at least one slot is empty.
            Case 15 '扇形
                If Environment.TickCount - TimeLong > 32 Then
                    Mouse_x = e.X - 4 : Mouse_y = e.Y - 4
                    If Mouse_x > 0 And Mouse_y > 0 Then
                        ' Once all three points are set, nothing is redrawn and the finished pie
                        ' stays on screen. TimeLong still advances.
                        If LinePoint(0).X = -1 Or LinePoint(1).X = -1 Or LinePoint(2).X = -1 Then
                            Dim bit1 As Bitmap = New Bitmap(bit0)
                            Dim g1 As Graphics = Graphics.FromImage(bit1)
                            SetHQForGraph(g1)
                            g1.DrawLine(Pens.Red, 0, Mouse_y, bit0.Width, Mouse_y)
                            g1.DrawLine(Pens.Red, Mouse_x, 0, Mouse_x, bit0.Height)
                            ' One point placed: a line runs from it to the cursor. Two placed: the
                            ' pie is previewed with the cursor as the third point.
                            If LinePoint(0).X <> -1 Then
                                If LinePoint(1).X = -1 Then
                                    g1.DrawLine(DrawLineColor, LinePoint(0).X, LinePoint(0).Y, Mouse_x, Mouse_y)
                                Else
                                    ' Get_Pie_Direction is given the first point and the cursor
                                    ' before DrawPie is called, so DrawPie draws with that
                                    ' direction already worked out for this frame.
                                    Get_Pie_Direction(LinePoint(0).X, LinePoint(0).Y, Mouse_x, Mouse_y)
                                    DrawPie(LinePoint(0).X, LinePoint(0).Y, LinePoint(1).X, LinePoint(1).Y, Mouse_x, Mouse_y, g1, True)
                                End If
                            End If
                            g1.Dispose()
                            ' This branch disposes the replaced image but does not call
                            ' GC.Collect.
                            If Not Image_Is_From_Layer Then PictureBox_PS.Image.Dispose()
                            PictureBox_PS.Image = bit1
                            Image_Is_From_Layer = False
                        End If
                        TimeLong = Environment.TickCount
                    End If
                End If
            ' Arrowed line: the points are joined straight or as a curve depending on
            ' isLinesJianTou, and an arrowhead is added on the last segment.
            Case 16 '箭头直线
                If Environment.TickCount - TimeLong > 32 Then
                    Mouse_x = e.X - 4 : Mouse_y = e.Y - 4
                    If Mouse_x > 0 And Mouse_y > 0 Then
                        Dim bit1 As Bitmap = New Bitmap(bit0)
                        Dim g1 As Graphics = Graphics.FromImage(bit1)
                        SetHQForGraph(g1)
                        g1.DrawLine(Pens.Red, 0, Mouse_y, bit0.Width, Mouse_y)
                        g1.DrawLine(Pens.Red, Mouse_x, 0, Mouse_x, bit0.Height)
                        LinePoint(LinePoint.Length - 1).X = Mouse_x
                        LinePoint(LinePoint.Length - 1).Y = Mouse_y
                        ' At least two points are required because the arrowhead uses index
                        ' Length-2 as its tail.
                        If LinePoint.Length > 1 Then
                            If isLinesJianTou Then
                                g1.DrawLines(DrawLineColor, LinePoint)
                            Else
                                g1.DrawCurve(DrawLineColor, LinePoint)
                            End If
                            ' The arrow runs from the second-to-last point to the cursor, so the
                            ' head follows the floating end. For example, points (10,10) and
                            ' cursor (60,10) give a head pointing right at (60,10).
                            Draw_Arrow(g1, LinePoint(LinePoint.Length - 2).X, LinePoint(LinePoint.Length - 2).Y, Mouse_x, Mouse_y, Arrow_Length, Arrow_Angle, DrawLineColor, False)
                        End If
                        g1.Dispose()
                        If Not Image_Is_From_Layer Then
                            PictureBox_PS.Image.Dispose()
                            GC.Collect()
                        End If
                        PictureBox_PS.Image = bit1
                        Image_Is_From_Layer = False
                        TimeLong = Environment.TickCount
                    End If
                End If
            ' Bracket preview between the anchor and the cursor. KuoHao_r and KuoHao_r2 are passed
            ' through to DrawKuoHao.
            Case 17 '括号
                If Environment.TickCount - TimeLong > 32 Then
                    Mouse_x = e.X - 4 : Mouse_y = e.Y - 4
                    If Mouse_x > 0 And Mouse_y > 0 Then
                        Dim bit1 As Bitmap = New Bitmap(bit0)
                        Dim g1 As Graphics = Graphics.FromImage(bit1)
                        SetHQForGraph(g1)
                        g1.DrawLine(Pens.Red, 0, Mouse_y, bit0.Width, Mouse_y)
                        g1.DrawLine(Pens.Red, Mouse_x, 0, Mouse_x, bit0.Height)
                        If Line_x <> -1 Then DrawKuoHao(g1, DrawLineColor, KuoHao_r, KuoHao_r2, Line_x, Line_y, Mouse_x, Mouse_y)
                        g1.Dispose()
                        If Not Image_Is_From_Layer Then
                            PictureBox_PS.Image.Dispose()
                            GC.Collect()
                        End If
                        PictureBox_PS.Image = bit1
                        Image_Is_From_Layer = False
                        TimeLong = Environment.TickCount
                    End If
                End If
            ' Parallelogram preview. PingXingSiBianXing_Angle is passed to DrawPXSBX together with
            ' both points.
            Case 18 '平行四边形
                If Environment.TickCount - TimeLong > 32 Then
                    Mouse_x = e.X - 4 : Mouse_y = e.Y - 4
                    If Mouse_x > 0 And Mouse_y > 0 Then
                        Dim bit1 As Bitmap = New Bitmap(bit0)
                        Dim g1 As Graphics = Graphics.FromImage(bit1)
                        SetHQForGraph(g1)
                        g1.DrawLine(Pens.Red, 0, Mouse_y, bit0.Width, Mouse_y)
                        g1.DrawLine(Pens.Red, Mouse_x, 0, Mouse_x, bit0.Height)
                        '以上是画辅助线
                        If Line_x <> -1 Then DrawPXSBX(Line_x, Line_y, Mouse_x, Mouse_y, PingXingSiBianXing_Angle, g1, DrawLineColor)
                        g1.Dispose()
                        If Not Image_Is_From_Layer Then
                            PictureBox_PS.Image.Dispose()
                            GC.Collect()
                        End If
                        PictureBox_PS.Image = bit1
                        Image_Is_From_Layer = False
                        TimeLong = Environment.TickCount
                    End If
                End If
            ' Isosceles triangle preview. DJSBX_r is passed to DrawDJSBX together with both
            ' points.
            Case 19 '等腰三角形
                If Environment.TickCount - TimeLong > 32 Then
                    Mouse_x = e.X - 4 : Mouse_y = e.Y - 4
                    If Mouse_x > 0 And Mouse_y > 0 Then
                        Dim bit1 As Bitmap = New Bitmap(bit0)
                        Dim g1 As Graphics = Graphics.FromImage(bit1)
                        SetHQForGraph(g1)
                        g1.DrawLine(Pens.Red, 0, Mouse_y, bit0.Width, Mouse_y)
                        g1.DrawLine(Pens.Red, Mouse_x, 0, Mouse_x, bit0.Height)
                        '以上是画辅助线
                        If Line_x <> -1 Then DrawDJSBX(Line_x, Line_y, Mouse_x, Mouse_y, DJSBX_r, g1, DrawLineColor)
                        g1.Dispose()
                        If Not Image_Is_From_Layer Then
                            PictureBox_PS.Image.Dispose()
                            GC.Collect()
                        End If
                        PictureBox_PS.Image = bit1
                        Image_Is_From_Layer = False
                        TimeLong = Environment.TickCount
                    End If
                End If
            ' Length measurement: the preview runs while either the anchor Line_x or LinePoint(0)
            ' is unset. Once both are set, the last measurement stays frozen on screen.
            Case 20 '测量长度
                If Environment.TickCount - TimeLong > 32 Then
                    Mouse_x = e.X - 4 : Mouse_y = e.Y - 4
                    If Mouse_x > 0 And Mouse_y > 0 Then
                        ' With no anchor, only the guides show. With an anchor, Draw_Test_Length
                        ' draws from it to the cursor.
                        If Line_x = -1 Or LinePoint(0).X = -1 Then
                            Dim bit1 As Bitmap = New Bitmap(bit0)
                            Dim g1 As Graphics = Graphics.FromImage(bit1)
                            SetHQForGraph(g1)
                            g1.DrawLine(Pens.Red, 0, Mouse_y, bit0.Width, Mouse_y)
                            g1.DrawLine(Pens.Red, Mouse_x, 0, Mouse_x, bit0.Height)
                            If Line_x <> -1 Then Draw_Test_Length(Line_x, Line_y, Mouse_x, Mouse_y, g1)
                            g1.Dispose()
                            If Not Image_Is_From_Layer Then
                                PictureBox_PS.Image.Dispose()
                                GC.Collect()
                            End If
                            PictureBox_PS.Image = bit1
                            Image_Is_From_Layer = False
                        End If
                        TimeLong = Environment.TickCount
                    End If
                End If
            ' Angle measurement follows the same three-slot scheme as the pie branch. It fixes a
            ' vertex and a first arm, then previews with the cursor as the second arm.
            Case 21 '测量角度
                If Environment.TickCount - TimeLong > 32 Then
                    Mouse_x = e.X - 4 : Mouse_y = e.Y - 4
                    If Mouse_x > 0 And Mouse_y > 0 Then
                        ' When all three LinePoint slots are set, the preview stops and the drawn
                        ' angle is left as it is.
                        If LinePoint(0).X = -1 Or LinePoint(1).X = -1 Or LinePoint(2).X = -1 Then
                            Dim bit1 As Bitmap = New Bitmap(bit0)
                            Dim g1 As Graphics = Graphics.FromImage(bit1)
                            SetHQForGraph(g1)
                            g1.DrawLine(Pens.Red, 0, Mouse_y, bit0.Width, Mouse_y)
                            g1.DrawLine(Pens.Red, Mouse_x, 0, Mouse_x, bit0.Height)
                            If LinePoint(0).X <> -1 Then
                                If LinePoint(1).X = -1 Then
                                    g1.DrawLine(DrawLineColor, LinePoint(0).X, LinePoint(0).Y, Mouse_x, Mouse_y)
                                Else
                                    ' The direction is computed from the first point and the
                                    ' cursor before Draw_Test_Angle draws the three-point figure.
                                    Get_Pie_Direction(LinePoint(0).X, LinePoint(0).Y, Mouse_x, Mouse_y)
                                    Draw_Test_Angle(LinePoint(0).X, LinePoint(0).Y, LinePoint(1).X, LinePoint(1).Y, Mouse_x, Mouse_y, g1)
                                End If
                            End If
                            g1.Dispose()
                            If Not Image_Is_From_Layer Then
                                PictureBox_PS.Image.Dispose()
                                GC.Collect()
                            End If
                            PictureBox_PS.Image = bit1
                            Image_Is_From_Layer = False
                        End If
                        TimeLong = Environment.TickCount
                    End If
                End If
            ' Circle area measurement: the preview stops as soon as the third slot, LinePoint(2),
            ' is filled. Its first two slots behave as in the angle branch.
            Case 22 '测量面积（圆）
                If Environment.TickCount - TimeLong > 32 Then
                    Mouse_x = e.X - 4 : Mouse_y = e.Y - 4
                    If Mouse_x > 0 And Mouse_y > 0 Then
                        ' Only LinePoint(2) is tested, so this branch relies on the slots being
                        ' filled in order 0, 1, 2.
                        If LinePoint(2).X = -1 Then
                            Dim bit1 As Bitmap = New Bitmap(bit0)
                            Dim g1 As Graphics = Graphics.FromImage(bit1)
                            SetHQForGraph(g1)
                            g1.DrawLine(Pens.Red, 0, Mouse_y, bit0.Width, Mouse_y)
                            g1.DrawLine(Pens.Red, Mouse_x, 0, Mouse_x, bit0.Height)
                            If LinePoint(0).X <> -1 Then
                                If LinePoint(1).X = -1 Then
                                    g1.DrawLine(DrawLineColor, LinePoint(0).X, LinePoint(0).Y, Mouse_x, Mouse_y)
                                Else
                                    ' This call and the one in the ellipse branch differ only in
                                    ' their three flags. Here the first flag comes from
                                    ' isShowCircle_.
                                    Draw_Test_Circle(LinePoint(0).X, LinePoint(0).Y, LinePoint(1).X, LinePoint(1).Y, Mouse_x, Mouse_y, g1, isShowCircle_, True, True)
                                End If
                            End If
                            g1.Dispose()
                            If Not Image_Is_From_Layer Then
                                PictureBox_PS.Image.Dispose()
                                GC.Collect()
                            End If
                            PictureBox_PS.Image = bit1
                            Image_Is_From_Layer = False
                        End If
                        TimeLong = Environment.TickCount
                    End If
                End If
            ' Ellipse area measurement uses the same three-slot flow and the same helper as the
            ' circle branch, with flags True, False, True.
            Case 23 '面积（椭圆）
                If Environment.TickCount - TimeLong > 32 Then
                    Mouse_x = e.X - 4 : Mouse_y = e.Y - 4
                    If Mouse_x > 0 And Mouse_y > 0 Then
                        If LinePoint(2).X = -1 Then
                            Dim bit1 As Bitmap = New Bitmap(bit0)
                            Dim g1 As Graphics = Graphics.FromImage(bit1)
                            SetHQForGraph(g1)
                            g1.DrawLine(Pens.Red, 0, Mouse_y, bit0.Width, Mouse_y)
                            g1.DrawLine(Pens.Red, Mouse_x, 0, Mouse_x, bit0.Height)
                            If LinePoint(0).X <> -1 Then
                                If LinePoint(1).X = -1 Then
                                    g1.DrawLine(DrawLineColor, LinePoint(0).X, LinePoint(0).Y, Mouse_x, Mouse_y)
                                Else
                                    Draw_Test_Circle(LinePoint(0).X, LinePoint(0).Y, LinePoint(1).X, LinePoint(1).Y, Mouse_x, Mouse_y, g1, True, False, True)
                                End If
                            End If
                            g1.Dispose()
                            If Not Image_Is_From_Layer Then
                                PictureBox_PS.Image.Dispose()
                                GC.Collect()
                            End If
                            PictureBox_PS.Image = bit1
                            Image_Is_From_Layer = False
                        End If
                        TimeLong = Environment.TickCount
                    End If
                End If
            ' Freehand stroke: unlike every other branch, this one draws straight onto the
            ' displayed image, so segments accumulate instead of being erased each frame. It runs
            ' only while tempType_ is 1.
            Case 24 '曲线
                If tempType_ = 1 And Environment.TickCount - TimeLong > 32 Then
                    ' Mouse_x = -1 marks the start of a stroke. The first move only records the
                    ' position, and each later move joins the previous position to the new one.
                    If Mouse_x <> -1 Then
                        Dim x_ As Integer = Mouse_x : Dim y_ As Integer = Mouse_y
                        Mouse_x = e.X - 4 : Mouse_y = e.Y - 4
                        ' PictureBox_PS.Image is modified in place, so Refresh is needed below to
                        ' make the control repaint the changed bitmap.
                        Dim g1 As Graphics = Graphics.FromImage(PictureBox_PS.Image)
                        SetHQForGraph(g1)
                        g1.DrawLine(DrawLineColor, x_, y_, Mouse_x, Mouse_y)
                        g1.Save()
                        g1.Dispose()
                        PictureBox_PS.Refresh()
                    Else
                        Mouse_x = e.X - 4 : Mouse_y = e.Y - 4
                    End If
                    ' Every accepted position, including the first, is appended to vecArray_,
                    ' which therefore holds the stroke's points in the order they were drawn.
                    vecArray_.Add(New Point(Mouse_x, Mouse_y))
                    TimeLong = Environment.TickCount
                End If
            ' A 20-pixel crosshair follows the cursor over a fresh copy of bit0, as in free
            ' selection, but with no colour sampling.
            Case 25
                If Environment.TickCount - TimeLong > 32 Then
                    ' This case shifts by 10 instead of 4 and has no edge check.
                    Mouse_x = e.X - 10 : Mouse_y = e.Y - 10
                    Dim bit1 As Bitmap = New Bitmap(bit0)
                    Dim g1 As Graphics = Graphics.FromImage(bit1)
                    SetHQForGraph(g1)
                    g1.DrawLine(Pens.Red, Mouse_x - 10, Mouse_y, Mouse_x + 10, Mouse_y)
                    g1.DrawLine(Pens.Red, Mouse_x, Mouse_y - 10, Mouse_x, Mouse_y + 10)
                    g1.Save()
                    g1.Dispose()
                    ' The replaced image is disposed when it is not a layer image, without a
                    ' forced collection.
                    If Not Image_Is_From_Layer Then PictureBox_PS.Image.Dispose()
                    PictureBox_PS.Image = bit1
                    Image_Is_From_Layer = False
                    TimeLong = Environment.TickCount
                End If
            ' Rectangle selection locked to the aspect ratio rectWidth_:rectHeight_. Whichever
            ' cursor distance from the anchor needs the larger box decides the size, and the other
            ' coordinate is recomputed to match.
            Case 26
                If Environment.TickCount - TimeLong > 32 Then
                    Mouse_x = e.X - 4 : Mouse_y = e.Y - 4
                    If Select_x1 <> -1 Then
                        Dim x1 As Integer = Abs(Mouse_x - Select_x1)
                        Dim y1 As Integer = Abs(Mouse_y - Select_y1)
                        ' y2 is the height that matches the horizontal distance at the locked
                        ' ratio. For example, a 4:3 ratio, anchor (100, 100) and cursor (180, 130)
                        ' give x1=80, y1=30 and y2=60.
                        Dim y2 As Integer = x1 * rectHeight_ / rectWidth_
                        ' When the matching height exceeds the actual one, the width leads and y
                        ' is moved. In the example Mouse_y becomes 160. Otherwise the height leads
                        ' and x is recomputed from y1.
                        If y2 > y1 Then
                            If Mouse_y > Select_y1 Then
                                Mouse_y = Select_y1 + y2
                                ' A box that would pass the bitmap's bottom or right edge abandons
                                ' the frame. TimeLong is not reset then, so the next move is tried
                                ' at once. The top and left edges are left to the positive check
                                ' below.
                                If Mouse_y > bit0.Height Then Return
                            Else
                                Mouse_y = Select_y1 - y2
                            End If
                        Else
                            ' For example, a 4:3 ratio, anchor (100, 100) and cursor (120, 190):
                            ' y1=90 and y2=27 is not larger, so x1 = 90*4/3 = 120 and Mouse_x
                            ' becomes 220.
                            x1 = y1 * rectWidth_ / rectHeight_
                            If Mouse_x > Select_x1 Then
                                Mouse_x = Select_x1 + x1
                                If Mouse_x > bit0.Width Then Return
                            Else
                                Mouse_x = Select_x1 - x1
                            End If
                        End If
                    End If
                    ' Drawing uses the adjusted corner, so the rectangle shown always keeps the
                    ' locked ratio, apart from rounding to whole pixels.
                    If Mouse_x > 0 And Mouse_y > 0 Then
                        Dim bit1 As Bitmap = New Bitmap(bit0)
                        Dim g1 As Graphics = Graphics.FromImage(bit1)
                        SetHQForGraph(g1)
                        g1.DrawLine(Pens.Red, 0, Mouse_y, bit0.Width, Mouse_y)
                        g1.DrawLine(Pens.Red, Mouse_x, 0, Mouse_x, bit0.Height)
                        If Select_x1 <> -1 Then g1.DrawRectangle(SelectLine, Math.Min(Select_x1, Mouse_x), Math.Min(Select_y1, Mouse_y), Math.Abs(Mouse_x - Select_x1), Math.Abs(Mouse_y - Select_y1))
                        g1.Dispose()
                        If Not Image_Is_From_Layer Then
                            PictureBox_PS.Image.Dispose()
                            GC.Collect()
                        End If
                        PictureBox_PS.Image = bit1
                        Image_Is_From_Layer = False
                        TimeLong = Environment.TickCount
                    End If
                End If 'TickCount
        End Select '模式区分
    End Sub


End Class
