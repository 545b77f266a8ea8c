' Renders the chart control in layers on shared bitmap fields. DrawAxis paints the frame, tick
' marks, tick values, axis captions and title onto Bit_Axis, which is sized to the whole control.
' DrawLine and DrawLine_Same paint the grid and the data series onto Bit_Line, which is sized to
' the plot area. DrawSelect paints selection bands underneath a copy of Bit_Line into Bit_Select.
' UpData then copies Bit_Axis into the picture box and overlays the plot, label and path layers,
' so it must run after the layers it shows have been redrawn. All methods map data to pixels with
' the same Min, Zoom and Bit_Draw_* values.
Imports System.Drawing.Drawing2D

Partial Public Class DrawCurve
    Inherits UserControl

#Region "内部变量"
#End Region


#Region "属性"
    'Axis起始值
    'Axis步进值
    'Axis实际起始值
    'Axis缩放
#End Region

#Region "路径相关"
#End Region

#Region "选择区"
#End Region

#Region "属性"
#End Region

    ''' <summary>
    ''' Paints the static axis layer. The plot rectangle is Bit_Draw_x, Bit_Draw_y, Bit_Draw_w,
    ''' Bit_Draw_h in control pixels. A value v maps to the vertical pixel bottom - (v - Min) * Zoom
    ''' and to the horizontal pixel Bit_Draw_x + (v - MinX) * Zoom_X.
    ''' </summary>
    Public Sub DrawAxis()
        Dim G As Graphics
        Dim i_value, i_value2, i_value3 As Double
        Dim i, ii, iii, i_Bottom, k As Integer
        Dim mFormat As New StringFormat

        ' The bitmap is reallocated only when the control size changes; otherwise the existing one
        ' is cleared and repainted.
        If (Bit_Axis.Width <> Me.Width) Or (Bit_Axis.Height <> Me.Height) Then
            Bit_Axis.Dispose()
            Bit_Axis = New Bitmap(Me.Width, Me.Height)
        End If

        G = Graphics.FromImage(Bit_Axis)
        G.CompositingQuality = Drawing.Drawing2D.CompositingQuality.HighQuality
        G.InterpolationMode = InterpolationMode.HighQualityBilinear
        G.SmoothingMode = SmoothingMode.HighQuality
        G.Clear(AxisBackColor)
        ' With IsFillLine the full frame is drawn whatever the per-axis flags say; otherwise only
        ' the enabled axis lines are drawn.
        If IsFillLine Then
            G.DrawRectangle(AxisLine, Bit_Draw_x, Bit_Draw_y, Bit_Draw_w, Bit_Draw_h)
        Else

            If IsShowLeftYAxis Then
                G.DrawLine(AxisLine, Bit_Draw_x, Bit_Draw_y, Bit_Draw_x, Bit_Draw_y + Bit_Draw_h)
            End If
            If IsShowRightYAxis Then
                i = Bit_Draw_x + Bit_Draw_w
                G.DrawLine(AxisLine, i, Bit_Draw_y, i, Bit_Draw_y + Bit_Draw_h)
            End If
            If IsShowXAxis Then
                i = Bit_Draw_y + Bit_Draw_h
                G.DrawLine(AxisLine, Bit_Draw_x, i, Bit_Draw_x + Bit_Draw_w, i)
            End If
        End If

        ' The pixel row of the plot's bottom edge, where MinYLeft and MinYRight map to.
        i_Bottom = Bit_Draw_y + Bit_Draw_h
        If IsShowLeftYAxis Then
            i = Bit_Draw_x - Axis_Short_Line
            ii = Bit_Draw_x - Axis_Long_Line
            ' Each major step is split into five minor steps. For example, Y_Left_Step 10 gives
            ' minor ticks every 2 units.
            i_value = Y_Left_Step / 5
            i_value2 = Y_left_Start - i_value
            ' This pass walks downward from the first major tick and draws short ticks below it,
            ' down to MinYLeft. With Y_left_Start 20 and MinYLeft 15, ticks land at 18 and 16, and
            ' the loop stops at 14.
            Do While i_value2 >= MinYLeft
                iii = CInt(i_Bottom - (i_value2 - MinYLeft) * Zoom_Y_Left)
                G.DrawLine(AxisLine, Bit_Draw_x, iii, i, iii)
                i_value2 -= i_value
            Loop
            i_value2 = Y_left_Start
            mFormat.Alignment = StringAlignment.Far
            ' This pass walks upward. Each major value gets a long tick and its text, then up to
            ' four minor ticks follow before the next major one. For example, after 20 come 22,
            ' 24, 26 and 28, and any that exceed MaxYLeft are dropped.
            Do While i_value2 <= MaxYLeft
                iii = CInt(i_Bottom - (i_value2 - MinYLeft) * Zoom_Y_Left)
                G.DrawLine(AxisLine, Bit_Draw_x, iii, ii, iii)
                ' Far alignment right-justifies the value so it ends 2 pixels left of the long
                ' tick.
                G.DrawString(GetValueStr(i_value2), AxisValueFont, AxisTextColor, ii - 2, iii - DrawYAxisValueHeight, mFormat)

                i_value3 = i_value2
                For k = 1 To 4
                    i_value3 += i_value
                    If i_value3 <= MaxYLeft Then
                        iii = CInt(i_Bottom - (i_value3 - MinYLeft) * Zoom_Y_Left)
                        G.DrawLine(AxisLine, Bit_Draw_x, iii, i, iii)
                    Else
                        Exit For
                    End If
                Next
                i_value2 += Y_Left_Step
            Loop
            ' To rotate the caption, the origin is moved to the point (5, i), the drawing is
            ' rotated 270 degrees and the origin is moved back. The text drawn at (5, i) is
            ' therefore rotated about that point and reads bottom to top, centred on the plot's
            ' vertical middle.
            If Axis_Y_Left_Text <> "" Then
                i = Bit_Draw_y + Bit_Draw_h \ 2
                G.TranslateTransform(-5, -i, Drawing2D.MatrixOrder.Append)
                G.RotateTransform(270, Drawing2D.MatrixOrder.Append)
                G.TranslateTransform(5, i, Drawing2D.MatrixOrder.Append)
                mFormat.Alignment = StringAlignment.Center
                mFormat.LineAlignment = StringAlignment.Near
                G.DrawString(Axis_Y_Left_Text, AxisTextFont, AxisTextColor, 5, i, mFormat)
                ' The Graphics object is recreated here to drop the rotation, so that the right
                ' axis and the X axis are drawn untransformed. StringFormat is not reset this way,
                ' so its alignment values carry into the later sections.
                mFormat.FormatFlags = 0
                G.Dispose()
                G = Graphics.FromImage(Bit_Axis)
                G.CompositingQuality = Drawing.Drawing2D.CompositingQuality.HighQuality
                G.InterpolationMode = InterpolationMode.HighQualityBilinear
                G.SmoothingMode = SmoothingMode.HighQuality
            End If
        End If
        ' Mirrors the left-axis section at the right edge of the plot. The ticks extend rightward,
        ' and the values are near-aligned 2 pixels past the long tick.
        If IsShowRightYAxis Then
            i = Bit_Draw_w + Bit_Draw_x + Axis_Short_Line
            ii = Bit_Draw_w + Bit_Draw_x + Axis_Long_Line
            i_value = Y_Right_Step / 5
            i_value2 = Y_Right_Start - i_value
            Do While i_value2 >= MinYRight
                iii = CInt(i_Bottom - (i_value2 - MinYRight) * Zoom_Y_Right)

                G.DrawLine(AxisLine, Bit_Draw_x + Bit_Draw_w, iii, i, iii)
                i_value2 -= i_value
            Loop
            i_value2 = Y_Right_Start
            mFormat.Alignment = StringAlignment.Near
            Do While i_value2 <= MaxYRight
                iii = CInt(i_Bottom - (i_value2 - MinYRight) * Zoom_Y_Right)
                G.DrawLine(AxisLine, Bit_Draw_x + Bit_Draw_w, iii, ii, iii)
                G.DrawString(GetValueStr(i_value2), AxisValueFont, AxisTextColor, ii + 2, iii - DrawYAxisValueHeight, mFormat)
                i_value3 = i_value2
                For k = 1 To 4
                    i_value3 += i_value
                    If i_value3 <= MaxYRight Then
                        iii = CInt(i_Bottom - (i_value3 - MinYRight) * Zoom_Y_Right)
                        G.DrawLine(AxisLine, Bit_Draw_x + Bit_Draw_w, iii, i, iii)
                    Else
                        Exit For
                    End If
                Next
                i_value2 += Y_Right_Step
            Loop

            ' The same rotate-about-a-point technique is used here, but with 90 degrees around
            ' (DrawRightYAxis_x, i), so the caption reads top to bottom.
            If Axis_Y_Right_Text <> "" Then
                i = Bit_Draw_y + Bit_Draw_h \ 2
                G.TranslateTransform(-DrawRightYAxis_x, -i, Drawing2D.MatrixOrder.Append)
                G.RotateTransform(90, Drawing2D.MatrixOrder.Append)
                G.TranslateTransform(DrawRightYAxis_x, i, Drawing2D.MatrixOrder.Append)

                mFormat.Alignment = StringAlignment.Center
                mFormat.LineAlignment = StringAlignment.Near

                G.DrawString(Axis_Y_Right_Text, AxisTextFont, AxisTextColor, DrawRightYAxis_x, i, mFormat)
                mFormat.FormatFlags = 0
                G.Dispose()
                G = Graphics.FromImage(Bit_Axis)
                G.CompositingQuality = Drawing.Drawing2D.CompositingQuality.HighQuality
                G.InterpolationMode = InterpolationMode.HighQualityBilinear
                G.SmoothingMode = SmoothingMode.HighQuality
            End If
        End If

        ' X ticks hang downward from the plot's bottom edge. The short ticks end at i and the long
        ' ticks at ii, and the same five-way minor subdivision applies.
        If IsShowXAxis Then
            i = Bit_Draw_y + Bit_Draw_h + Axis_Short_Line
            ii = Bit_Draw_y + Bit_Draw_h + Axis_Long_Line
            i_value = X_Step / 5
            i_value2 = X_Start - i_value
            Do While i_value2 >= MinX
                iii = CInt(Bit_Draw_x + (i_value2 - MinX) * Zoom_X)
                G.DrawLine(AxisLine, iii, i, iii, Bit_Draw_y + Bit_Draw_h)
                i_value2 -= i_value
            Loop
            i_value2 = X_Start
            mFormat.Alignment = StringAlignment.Center
            Do While i_value2 <= MaxX
                iii = CInt(Bit_Draw_x + (i_value2 - MinX) * Zoom_X)
                G.DrawLine(AxisLine, iii, ii, iii, Bit_Draw_y + Bit_Draw_h)
                ' Each X value is centred horizontally under its long tick, 2 pixels below it,
                ' using the Axis_X_Format pattern.
                G.DrawString(GetFormatStr(i_value2, Axis_X_Format), AxisValueFont, AxisTextColor, iii, ii + 2, mFormat)
                i_value3 = i_value2
                For k = 1 To 4
                    i_value3 += i_value
                    If i_value3 <= MaxX Then
                        iii = CInt(Bit_Draw_x + (i_value3 - MinX) * Zoom_X)
                        G.DrawLine(AxisLine, iii, i, iii, Bit_Draw_y + Bit_Draw_h)
                    Else
                        Exit For
                    End If
                Next
                i_value2 += X_Step
            Loop

            ' The X caption is centred under the plot at the fixed row DrawXAxis_y.
            If Axis_X_Text <> "" Then
                mFormat.Alignment = StringAlignment.Center
                G.DrawString(Axis_X_Text, AxisTextFont, AxisTextColor, Bit_Draw_x + Bit_Draw_w \ 2, DrawXAxis_y, mFormat)
            End If
        End If

        ' The title is centred over the plot area, 10 pixels from the top of the control.
        If (Title <> "") And (IsShowTitle) Then
            mFormat.Alignment = StringAlignment.Center
            G.DrawString(Title, TitleFont, AxisTextColor, Bit_Draw_x + Bit_Draw_w \ 2, 10, mFormat)
        End If

        G.Save()
        G.Dispose()
    End Sub


    ''' <summary>
    ''' Builds the selection layer. The bands are painted first and Bit_Line is drawn over them, so
    ''' the bands show only where Bit_Line is transparent. DrawLine clears Bit_Line to transparent
    ''' when IsSelectArea is set. The boundary lines are drawn last, on top of everything.
    ''' </summary>
    Public Sub DrawSelect()
        ' Bit_Select is reallocated on every call to match the current Bit_Line size, so Bit_Line
        ' must already be drawn.
        Bit_Select.Dispose()
        Bit_Select = New Bitmap(Bit_Line.Width, Bit_Line.Height)
        Dim G As Graphics = Graphics.FromImage(Bit_Select)
        G.CompositingQuality = Drawing.Drawing2D.CompositingQuality.HighQuality
        G.InterpolationMode = InterpolationMode.HighQualityBilinear
        G.SmoothingMode = SmoothingMode.HighQuality
        G.Clear(DrawBackColor)
        Dim i, ii As Integer
        Dim sa As ClassSelect
        ' The loops start at index 1, so SelectArea(0) is never drawn, and the number drawn for
        ' each area is its array index.
        Dim len As Integer = SelectArea.Length - 1
        For i = 1 To len
            sa = SelectArea(i)
            If sa.IsShow Then
                ' The boundaries i and j may come in either order. The band always starts at the
                ' smaller one and is as wide as their difference. Each area gets a 20-pixel strip
                ' at the top, starting at row 1, and another at the bottom, ending one pixel above
                ' the edge.
                If sa.i < sa.j Then
                    ii = sa.j - sa.i
                    G.FillRectangle(sa.BackColor, sa.i, 1, ii, 20)
                    G.FillRectangle(sa.BackColor, sa.i, Bit_Line.Height - 20 - 1, ii, 20)
                Else
                    ii = sa.i - sa.j
                    G.FillRectangle(sa.BackColor, sa.j, 1, ii, 20)
                    G.FillRectangle(sa.BackColor, sa.j, Bit_Line.Height - 20 - 1, ii, 20)
                End If
                ' The number is drawn only when the band is wider than 10 pixels.
                If ii > 10 Then
                    ' Midpoint plus half the width gives the larger boundary. For example, with i
                    ' 100 and j 160, this is 130 + 30 = 160, so the number starts at the band's
                    ' right edge.
                    ii = (sa.i + sa.j) \ 2 + ii \ 2
                    G.DrawString(i.ToString, Font, AxisTextColor, ii, Bit_Draw_h - 16)
                End If
            End If
        Next
        G.DrawImage(Bit_Line, 0, 0, Bit_Line.Width, Bit_Line.Height)
        For i = 1 To len
            sa = SelectArea(i)
            If sa.IsShow Then
                ' Boundary lines are drawn only when the boundary lies strictly between 1 and the
                ' bitmap width.
                If (sa.i > 1) And (sa.i < Bit_Line.Width) Then
                    G.DrawLine(sa.Pen, sa.i, 0, sa.i, Bit_Line.Height)
                End If
                If (sa.j > 1) And (sa.j < Bit_Line.Width) Then
                    G.DrawLine(sa.Pen, sa.j, 0, sa.j, Bit_Line.Height)
                End If
            End If
        Next
        G.Save()
        G.Dispose()
    End Sub

    ''' <summary>
    ''' Composes the visible image. Bit_Axis is the base, and the plot layer is placed inside the
    ''' axis frame, offset by one pixel and shrunk by one. Then the label and path overlays are
    ''' added.
    ''' </summary>
    Public Sub UpData()
        ' The old image is disposed before being replaced by a fresh copy, so that repeated
        ' refreshes do not keep earlier bitmaps alive.
        P_Main.Image.Dispose()
        P_Main.Image = New Bitmap(Bit_Axis)
        Dim G As Graphics = Graphics.FromImage(P_Main.Image)
        G.CompositingQuality = Drawing.Drawing2D.CompositingQuality.HighQuality
        G.InterpolationMode = InterpolationMode.HighQualityBilinear
        G.SmoothingMode = SmoothingMode.HighQuality
        ' Bit_Select already contains Bit_Line, so exactly one of the two is drawn.
        If IsSelectArea Then
            G.DrawImage(Bit_Select, Bit_Draw_x + 1, Bit_Draw_y + 1, Bit_Draw_w - 1, Bit_Draw_h - 1)
        Else
            G.DrawImage(Bit_Line, Bit_Draw_x + 1, Bit_Draw_y + 1, Bit_Draw_w - 1, Bit_Draw_h - 1)
        End If
        ' The label bitmap is pinned 10 pixels inside the plot's top-right corner.
        If IsShowLabel Then
            G.DrawImage(Bit_Label, Bit_Draw_x + Bit_Draw_w - Bit_Label.Width - 10, Bit_Draw_y + 10, Bit_Label.Width, Bit_Label.Height)
        End If
        If IsPath Then
            ' A single path point with PathIndex -1 skips the whole overlay, including markers. A
            ' single point with any other PathIndex gets only its marker, because DrawLines needs
            ' at least two points.
            If PathPoint.Length = 1 Then
                If PathIndex = -1 Then GoTo aa
            Else
                G.DrawLines(PathPen, PathPoint)
            End If
            '绘制线上数据点
            For i As Integer = 0 To PathPoint.Length - 1
                ' Each path point gets a 6 by 6 square centred on it.
                G.FillRectangle(PathBackColor, PathPoint(i).X - 3, PathPoint(i).Y - 3, 6, 6)
            Next
        End If
aa:
        G.Save()
        G.Dispose()
        ' A garbage collection is forced after every refresh, because each call allocates a new
        ' full-size bitmap.
        GC.Collect()
    End Sub


    ''' <summary>
    ''' Draws every series against the X values of Lines(0). That sampling runs once, and its index
    ''' range is reused for the Y values of every other series. Lines(0) itself is only the X
    ''' source, since the series loop starts at 1, so all series must share its index range.
    ''' </summary>
    Public Sub DrawLine_Same()
        ' Bit_Line is sized to the plot area, not the control. It is reallocated only when that
        ' size changes.
        If (Bit_Line.Width <> Bit_Draw_w) Or (Bit_Line.Height <> Bit_Draw_h) Then
            Bit_Line.Dispose()
            Bit_Line = New Bitmap(Bit_Draw_w, Bit_Draw_h)
        End If
        Dim G As Graphics = Graphics.FromImage(Bit_Line)
        G.CompositingQuality = Drawing.Drawing2D.CompositingQuality.HighQuality
        G.InterpolationMode = InterpolationMode.HighQualityBilinear
        G.SmoothingMode = SmoothingMode.HighQuality
        ' In selection mode the background stays transparent so that DrawSelect's bands can show
        ' through.
        If IsSelectArea = False Then
            G.Clear(DrawBackColor)
        Else
            G.Clear(Color.Transparent)
        End If
        If IsShowGrid Then DrawGrid(G)
        If IsLine Then
            '曲线部分
            Dim len As Integer
            Dim ii As Integer
            Dim i, i_N, i_total As Integer
            Dim h As Integer = Bit_Line.Height
            Dim l1 As ClassLine = Lines(0)
            len = l1.EndIndex - l1.StartIndex + 1
            ' With fewer than two points there is nothing to connect, and the method returns at
            ' once.
            If len < 2 Then Exit Sub

            ' At most MaxN points fill DrawP one per sample, with step 1. Beyond MaxN the data is
            ' thinned by a fixed stride.
            If len <= MaxN Then
                If len <> DrawP.Length Then ReDim DrawP(len - 1)
                len = 0
                For i = l1.StartIndex To l1.EndIndex
                    DrawP(len).X = CInt((l1.x(i) - MinX) * Zoom_X)
                    len = len + 1
                Next
                i_N = 1
            Else
                ' The stride is len / MaxN rounded up. For example, len 1000 and MaxN 300 give 3,
                ' then 4 because 3 × 300 ≠ 1000. Then i_total is 1000 \ 4 + 1 = 251, so DrawP
                ' holds indices 0 to 251. The stride loop fills 250 of them, and the loop below
                ' fills the last two with the final point.
                i_N = len \ MaxN
                If i_N * MaxN <> len Then i_N = i_N + 1
                i_total = len \ i_N + 1
                len = 0
                ReDim DrawP(i_total)
                For i = l1.StartIndex To l1.EndIndex Step i_N
                    DrawP(len).X = CInt((l1.x(i) - MinX) * Zoom_X)
                    len = len + 1
                Next
                ' The tail is padded with the last sample so that the array has no zeroed points
                ' left over from ReDim, and the drawn line always ends on the true last value.
                Do While len <= i_total
                    DrawP(len).X = CInt((l1.x(l1.EndIndex) - MinX) * Zoom_X)
                    len = len + 1
                Loop
            End If
            ' Each series uses the same stride and padding as the X pass, so DrawP's X values stay
            ' paired with the matching Y values.
            For ii = 1 To Lines.Length - 1
                l1 = Lines(ii)
                len = 0
                ' Y values are computed when either flag is set, but only IsShowLine leads to any
                ' drawing in this method.
                If l1.IsShowDataPoint Or l1.IsShowLine Then
                    If l1.YAxisIsLeft Then
                        For i = Lines(0).StartIndex To Lines(0).EndIndex Step i_N
                            DrawP(len).Y = CInt(h - (l1.y(i) - MinYLeft) * Zoom_Y_Left)
                            len = len + 1
                        Next
                        Do While len <= i_total
                            DrawP(len).Y = CInt(h - (l1.y(Lines(0).EndIndex) - MinYLeft) * Zoom_Y_Left)
                            len = len + 1
                        Loop
                    Else
                        For i = Lines(0).StartIndex To Lines(0).EndIndex Step i_N
                            DrawP(len).Y = CInt(h - (l1.y(i) - MinYRight) * Zoom_Y_Right)
                            len = len + 1
                        Next
                        Do While len <= i_total
                            DrawP(len).Y = CInt(h - (l1.y(Lines(0).EndIndex) - MinYRight) * Zoom_Y_Right)
                            len = len + 1
                        Loop
                    End If
                    ' DrawCurve passes a smoothed spline through the points, while DrawLines joins
                    ' them with straight segments.
                    If l1.IsShowLine Then
                        If l1.isDrawCurve Then
                            G.DrawCurve(l1.Pen, DrawP)
                        Else
                            G.DrawLines(l1.Pen, DrawP)
                        End If
                    End If
                End If
            Next
            G.Save()
        End If
        G.Dispose()
    End Sub

    ''' <summary>
    ''' Draws every series independently. Each one samples its own X and Y range into the shared
    ''' DrawP buffer, is stroked, and optionally gets data-point markers. Series with one point or
    ''' fewer, or with both display flags off, are skipped.
    ''' </summary>
    Public Sub DrawLine()
        If (Bit_Line.Width <> Bit_Draw_w) Or (Bit_Line.Height <> Bit_Draw_h) Then
            Bit_Line.Dispose()
            Bit_Line = New Bitmap(Bit_Draw_w, Bit_Draw_h)
        End If
        Dim G As Graphics = Graphics.FromImage(Bit_Line)
        G.CompositingQuality = Drawing.Drawing2D.CompositingQuality.HighQuality
        G.InterpolationMode = InterpolationMode.HighQualityBilinear
        G.SmoothingMode = SmoothingMode.HighQuality
        If IsSelectArea = False Then
            G.Clear(DrawBackColor)
        Else
            G.Clear(Color.Transparent)
        End If
        If IsShowGrid Then DrawGrid(G)
        If IsLine Then
            '曲线部分
            Dim i, len As Integer
            Dim len_Now As Integer
            Dim ii, iii As Integer
            Dim h As Integer = Bit_Line.Height
            For Each l1 As ClassLine In Lines
                len = l1.EndIndex - l1.StartIndex + 1
                ' Unlike DrawLine_Same, the loop starts at Lines(0), and each series uses its own
                ' StartIndex and EndIndex.
                If len <= 1 Then Continue For
                If (l1.IsShowDataPoint = False) And (l1.IsShowLine = False) Then Continue For
                ' iii holds the last valid DrawP index for the current series, whether sampling
                ' ran at step 1 or at the rounded-up stride ii. For example, len 1000 and MaxN 300
                ' give ii 4 and iii 251.
                If len <= MaxN Then
                    If len <> DrawP.Length Then ReDim DrawP(len - 1)
                    iii = len - 1
                    len = 0
                    For i = l1.StartIndex To l1.EndIndex
                        DrawP(len).X = CInt((l1.x(i) - MinX) * Zoom_X)
                        len = len + 1
                    Next
                    ii = 1
                Else
                    ii = len \ MaxN
                    If ii * MaxN <> len Then ii = ii + 1
                    iii = len \ ii + 1
                    len = 0
                    ReDim DrawP(iii)
                    For i = l1.StartIndex To l1.EndIndex Step ii
                        DrawP(len).X = CInt((l1.x(i) - MinX) * Zoom_X)
                        len = len + 1
                    Next
                    Do While len <= iii
                        DrawP(len).X = CInt((l1.x(l1.EndIndex) - MinX) * Zoom_X)
                        len = len + 1
                    Loop
                End If

                ' The Y pass reuses the stride ii and the limit iii from the X pass. The padded
                ' tail repeats the series' final Y value.
                len_Now = 0
                If l1.YAxisIsLeft Then
                    For i = l1.StartIndex To l1.EndIndex Step ii
                        DrawP(len_Now).Y = CInt(h - (l1.y(i) - MinYLeft) * Zoom_Y_Left)
                        len_Now = len_Now + 1
                    Next
                    Do While len_Now <= iii
                        DrawP(len_Now).Y = CInt(h - (l1.y(l1.EndIndex) - MinYLeft) * Zoom_Y_Left)
                        len_Now = len_Now + 1
                    Loop
                Else
                    For i = l1.StartIndex To l1.EndIndex Step ii
                        DrawP(len_Now).Y = CInt(h - (l1.y(i) - MinYRight) * Zoom_Y_Right)
                        len_Now = len_Now + 1
                    Next
                    Do While len_Now <= iii
                        DrawP(len_Now).Y = CInt(h - (l1.y(l1.EndIndex) - MinYRight) * Zoom_Y_Right)
                        len_Now = len_Now + 1
                    Loop
                End If
                If l1.IsShowLine Then
                    If l1.isDrawCurve Then
                        G.DrawCurve(l1.Pen, DrawP)
                    Else
                        G.DrawLines(l1.Pen, DrawP)
                    End If
                End If

                ' Markers go on every entry of DrawP, including the padded tail, so the final
                ' point can be marked more than once.
                iii = DrawP.Length - 1
                If l1.IsShowDataPoint Then
                    '绘制数据点
                    If l1.DataPoint_IsFill Then
                        ' DataPoint_Size is the marker's full width; squares and circles are
                        ' offset by half of it to centre them on the point. Type values without a
                        ' matching Case draw nothing.
                        Select Case l1.DataPoint_Type
                            Case 0
                                ii = CInt(l1.DataPoint_Size / 2)
                                len = l1.DataPoint_Size
                                For len_Now = 0 To iii
                                    G.FillRectangle(l1.DataPoint_FillColor, DrawP(len_Now).X - ii, DrawP(len_Now).Y - ii, len, len)
                                Next
                            Case 1
                                ii = CInt(l1.DataPoint_Size / 2)
                                len = l1.DataPoint_Size
                                For len_Now = 0 To iii
                                    G.FillEllipse(l1.DataPoint_FillColor, DrawP(len_Now).X - ii, DrawP(len_Now).Y - ii, len, len)
                                Next
                            Case 2
                                ' The diamond's half-diagonal is 0.7 of the size. For example,
                                ' size 10 gives a diamond reaching 7 pixels left, right, up and
                                ' down of the point.
                                Dim pTemp(3) As Point
                                ii = CInt(l1.DataPoint_Size * 0.7)
                                For len_Now = 0 To iii
                                    pTemp(0).X = DrawP(len_Now).X - ii
                                    pTemp(0).Y = DrawP(len_Now).Y
                                    pTemp(1).X = DrawP(len_Now).X
                                    pTemp(1).Y = DrawP(len_Now).Y + ii
                                    pTemp(2).X = DrawP(len_Now).X + ii
                                    pTemp(2).Y = DrawP(len_Now).Y
                                    pTemp(3).X = DrawP(len_Now).X
                                    pTemp(3).Y = DrawP(len_Now).Y - ii
                                    G.FillPolygon(l1.DataPoint_FillColor, pTemp)
                                Next
                            ' Type 4 is a triangle with its base below the point and its apex
                            ' above it, since screen Y grows downward.
                            Case 4
                                Dim pTemp(2) As Point
                                ii = CInt(l1.DataPoint_Size / 2)
                                For len_Now = 0 To iii
                                    pTemp(0).X = DrawP(len_Now).X - ii
                                    pTemp(0).Y = DrawP(len_Now).Y + ii
                                    pTemp(1).X = DrawP(len_Now).X + ii
                                    pTemp(1).Y = pTemp(0).Y
                                    pTemp(2).X = DrawP(len_Now).X
                                    pTemp(2).Y = DrawP(len_Now).Y - ii
                                    G.FillPolygon(l1.DataPoint_FillColor, pTemp)
                                Next
                            ' Type 3 is the inverted triangle, with its base above the point and
                            ' its apex below it.
                            Case 3
                                Dim pTemp(2) As Point
                                ii = CInt(l1.DataPoint_Size / 2)
                                For len_Now = 0 To iii
                                    pTemp(0).X = DrawP(len_Now).X - ii
                                    pTemp(0).Y = DrawP(len_Now).Y - ii
                                    pTemp(1).X = DrawP(len_Now).X + ii
                                    pTemp(1).Y = pTemp(0).Y
                                    pTemp(2).X = DrawP(len_Now).X
                                    pTemp(2).Y = DrawP(len_Now).Y + ii
                                    G.FillPolygon(l1.DataPoint_FillColor, pTemp)
                                Next
                        End Select
                    Else
                        ' Outline markers use the same geometry as the filled branch, drawn with
                        ' DataPoint_Pen instead of DataPoint_FillColor.
                        Select Case l1.DataPoint_Type
                            Case 0
                                ii = CInt(l1.DataPoint_Size / 2)
                                len = l1.DataPoint_Size
                                For len_Now = 0 To iii
                                    G.DrawRectangle(l1.DataPoint_Pen, DrawP(len_Now).X - ii, DrawP(len_Now).Y - ii, len, len)
                                Next
                            Case 1
                                ii = CInt(l1.DataPoint_Size / 2)
                                len = l1.DataPoint_Size
                                For len_Now = 0 To iii
                                    G.DrawEllipse(l1.DataPoint_Pen, DrawP(len_Now).X - ii, DrawP(len_Now).Y - ii, len, len)
                                Next
                            Case 2
                                Dim pTemp(3) As Point
                                ii = CInt(l1.DataPoint_Size * 0.7)
                                For len_Now = 0 To iii
                                    pTemp(0).X = DrawP(len_Now).X - ii
                                    pTemp(0).Y = DrawP(len_Now).Y
                                    pTemp(1).X = DrawP(len_Now).X
                                    pTemp(1).Y = DrawP(len_Now).Y + ii
                                    pTemp(2).X = DrawP(len_Now).X + ii
                                    pTemp(2).Y = DrawP(len_Now).Y
                                    pTemp(3).X = DrawP(len_Now).X
                                    pTemp(3).Y = DrawP(len_Now).Y - ii
                                    G.DrawPolygon(l1.DataPoint_Pen, pTemp)
                                Next
                            Case 4
                                Dim pTemp(2) As Point
                                ii = CInt(l1.DataPoint_Size / 2)
                                For len_Now = 0 To iii
                                    pTemp(0).X = DrawP(len_Now).X - ii
                                    pTemp(0).Y = DrawP(len_Now).Y + ii
                                    pTemp(1).X = DrawP(len_Now).X + ii
                                    pTemp(1).Y = pTemp(0).Y
                                    pTemp(2).X = DrawP(len_Now).X
                                    pTemp(2).Y = DrawP(len_Now).Y - ii
                                    G.DrawPolygon(l1.DataPoint_Pen, pTemp)
                                Next
                            Case 3
                                Dim pTemp(2) As Point
                                ii = CInt(l1.DataPoint_Size / 2)
                                For len_Now = 0 To iii
                                    pTemp(0).X = DrawP(len_Now).X - ii
                                    pTemp(0).Y = DrawP(len_Now).Y - ii
                                    pTemp(1).X = DrawP(len_Now).X + ii
                                    pTemp(1).Y = pTemp(0).Y
                                    pTemp(2).X = DrawP(len_Now).X
                                    pTemp(2).Y = DrawP(len_Now).Y + ii
                                    G.DrawPolygon(l1.DataPoint_Pen, pTemp)
                                Next
                        End Select
                    End If

                End If
            Next
            G.Save()
        End If
        G.Dispose()
    End Sub

End Class
