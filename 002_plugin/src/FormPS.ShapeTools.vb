' Handles the editor's drawing-tool menu commands, pen dash styles, zoom and rotation presets,
' numeric shape parameters read through InputBoxStr, file drag-and-drop, and copying a rectangular
' or polygon selection into BitCut. Each drawing tool is a toggle on the shared DrawType code.
' Every tool except mode 8 needs a selected layer (SelectLayerIndex <> -1) to switch on: it calls
' CloseDrawType, stores its code, resets its in-progress state (Line_x or LinePoint) and stamps
' TimeLong, and a second click sets DrawType to 0 and calls NewDraw. Point-list tools finish by
' trimming LinePoint, shifting it into layer coordinates by Left_x and Top_y, and drawing on the
' Graphics that NewBitAddLayer fills in. The double-click handler clears whatever partial shape
' the active DrawType is collecting.
Imports MathSword.ModuleFun
Partial Public Class FormPS
    Inherits Form

    '-------显示坐标
    Private Sub 显示坐标ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 显示坐标ToolStripMenuItem.Click
        ' Toggle for mode 8: it switches on only when another mode is active and bit0 exists, and
        ' a second click while in mode 8 switches it off. If bit0 is Nothing and mode 8 is off,
        ' the click does nothing.
        If DrawType <> 8 And bit0 IsNot Nothing Then
            ' CloseDrawType is called before DrawType changes, so DrawType still holds the mode
            ' being left during that call.
            Call CloseDrawType()
            DrawType = 8
            ' TimeLong keeps the Environment.TickCount value, in milliseconds since system start,
            ' at which the mode began.
            TimeLong = Environment.TickCount
        Else
            If DrawType = 8 Then
                DrawType = 0
                Me.Text = "图像处理"
                ' Unlike the other tools, leaving mode 8 does not call NewDraw; the picture box is
                ' reset directly to bit0 and marked as showing a layer image.
                PictureBox_PS.Image = bit0
                Image_Is_From_Layer = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The dash-style items change the shared pen DrawLineColor in place, so the style applies to
    ''' every later stroke drawn with that pen, including curves and arrows.
    ''' </summary>
    Private Sub 直线ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem32.Click
        DrawLineColor.DashStyle = Drawing2D.DashStyle.Solid
    End Sub

    Private Sub 点线ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem34.Click
        DrawLineColor.DashStyle = Drawing2D.DashStyle.DashDot
    End Sub

    Private Sub 线段ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem35.Click
        DrawLineColor.DashStyle = Drawing2D.DashStyle.Dash
    End Sub

    Private Sub ToolStripMenuItem10_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem33.Click
        DrawLineColor.DashStyle = Drawing2D.DashStyle.Dot
    End Sub

    Private Sub FormPS_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Any key release clears Shift_Key, not only releasing Shift.
        Shift_Key = False
    End Sub

    Private Sub 线段2ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem36.Click
        ' A Custom style takes its shape from DashPattern, whose dash and gap lengths GDI+
        ' multiplies by the pen width, so with a 2-pixel pen the first dash spans 10 pixels and
        ' the gap 4.
        DrawLineColor.DashStyle = Drawing2D.DashStyle.Custom
        DrawLineColor.DashPattern = New Single() {5, 2, 5}
    End Sub

    Private Sub 开启ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles 开启ToolStripMenuItem2.Click
        ' Curve tool (mode 9); on enabling, LinePoint is cut to a single element before points are
        ' collected.
        If DrawType <> 9 And SelectLayerIndex <> -1 Then
            Call CloseDrawType()
            DrawType = 9
            开启ToolStripMenuItem2.Text = "关闭"
            ReDim LinePoint(0)
            TimeLong = System.Environment.TickCount
        Else
            If DrawType = 9 Then
                开启ToolStripMenuItem2.Text = "开启"
                DrawType = 0 : Dim x, w, h As Int32
                ' More than two entries are needed because the last one is dropped below, leaving
                ' at least two points for DrawCurve; with fewer, nothing is drawn but NewDraw
                ' still runs.
                If LinePoint.Length() > 2 Then
                    With Layer(SelectLayerIndex)
                        ' ReDim Preserve keeps every entry but the last, shrinking the array by
                        ' one.
                        ReDim Preserve LinePoint(0 To LinePoint.Length() - 2)
                        Dim bv As Boolean = False
                        w = .bit(.Bit_Current_Index).Width()
                        h = .bit(.Bit_Current_Index).Height()
                        ' Each point is shifted from canvas to layer coordinates: with Left_x =
                        ' 100 and Top_y = 50, (130, 60) becomes (30, 10). bv turns True once a
                        ' shifted point lies strictly inside the current bitmap, so a point on
                        ' column 0 or row 0 does not count, and the loop keeps shifting the
                        ' remaining points after that.
                        For x = 0 To LinePoint.Length() - 1
                            LinePoint(x).X -= .Left_x
                            LinePoint(x).Y -= .Top_y
                            If Not bv Then
                                If LinePoint(x).X > 0 And LinePoint(x).X < w Then
                                    If LinePoint(x).Y > 0 And LinePoint(x).Y < h Then bv = True
                                End If
                            End If
                        Next
                        ' The curve is drawn only when at least one point falls inside the layer;
                        ' NewBitAddLayer fills g with the Graphics to draw on.
                        If bv Then
                            Dim g As Graphics = Nothing
                            Call NewBitAddLayer(Layer(SelectLayerIndex), g)
                            ' Fill is used only for closed curves: closed with Line_Is_Fill fills
                            ' with DrawLineFill, closed without it outlines with DrawLineColor,
                            ' and an open curve is always stroked.
                            If Curve_IsClose Then
                                If Line_Is_Fill Then g.FillClosedCurve(DrawLineFill, LinePoint) Else g.DrawClosedCurve(DrawLineColor, LinePoint)
                            Else
                                g.DrawCurve(DrawLineColor, LinePoint)
                            End If
                            g.Save()
                        End If
                    End With
                End If
                Call NewDraw()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The three scaling-mode items act as a radio group: the chosen item is disabled and the other
    ''' two enabled, so the disabled item marks the current choice.
    ''' </summary>
    Private Sub 紧横向缩放ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 紧横向缩放ToolStripMenuItem.Click
        纵横向缩放ToolStripMenuItem.Enabled = True : 紧纵向缩放ToolStripMenuItem.Enabled = True : 紧横向缩放ToolStripMenuItem.Enabled = False
    End Sub

    Private Sub 紧纵向缩放ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 紧纵向缩放ToolStripMenuItem.Click
        纵横向缩放ToolStripMenuItem.Enabled = True : 紧纵向缩放ToolStripMenuItem.Enabled = False : 紧横向缩放ToolStripMenuItem.Enabled = True
    End Sub

    Private Sub 纵横向缩放ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 纵横向缩放ToolStripMenuItem.Click
        纵横向缩放ToolStripMenuItem.Enabled = False : 紧纵向缩放ToolStripMenuItem.Enabled = True : 紧横向缩放ToolStripMenuItem.Enabled = True
    End Sub

    Private Sub 其它ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 其它ToolStripMenuItem.Click
        Dim h As Double
        ' Only values that parse and fall in (0, 100] reach ZoomP; the prompt's default is 0.75.
        If Double.TryParse(InputBoxStr("输入缩放系数(0,100)", "缩放", "0.75", Me.Font), h) Then If h > 0 And h <= 100 Then Call ZoomP(h)
    End Sub

    ''' <summary>
    ''' The fixed zoom presets pass factors of 2, 1.5, 1.25, 0.8, 0.67 and 0.5 straight to ZoomP.
    ''' </summary>
    Private Sub ToolStripMenuItem13_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem13.Click
        Call ZoomP(2)
    End Sub

    Private Sub ToolStripMenuItem14_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem14.Click
        Call ZoomP(1.5)
    End Sub

    Private Sub ToolStripMenuItem15_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem15.Click
        Call ZoomP(1.25)
    End Sub

    Private Sub ToolStripMenuItem16_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem16.Click
        Call ZoomP(0.8)
    End Sub

    Private Sub ToolStripMenuItem17_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem17.Click
        Call ZoomP(0.67)
    End Sub

    Private Sub ToolStripMenuItem18_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem18.Click
        Call ZoomP(0.5)
    End Sub

    ''' <summary>
    ''' The fixed rotation presets pass angles of 90, 60, 45, 30, 15, 5 and 1 to RotateImage.
    ''' </summary>
    Private Sub ToolStripMenuItem21_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem21.Click
        Call RotateImage(90)
    End Sub

    Private Sub ToolStripMenuItem22_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem22.Click
        Call RotateImage(60)
    End Sub

    Private Sub ToolStripMenuItem23_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem23.Click
        Call RotateImage(45)
    End Sub

    Private Sub ToolStripMenuItem24_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem24.Click
        Call RotateImage(30)
    End Sub

    Private Sub ToolStripMenuItem25_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem25.Click
        Call RotateImage(15)
    End Sub

    Private Sub ToolStripMenuItem26_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem26.Click
        Call RotateImage(5)
    End Sub

    Private Sub ToolStripMenuItem27_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem27.Click
        Call RotateImage(1)
    End Sub

    Private Sub 其它ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 其它ToolStripMenuItem1.Click
        Dim h As Double
        ' Any parsed value, including negative ones or values above 360, is passed to RotateImage.
        If Double.TryParse(InputBoxStr("输入图像旋转角度[0,360]", "旋转", "10", Me.Font), h) Then Call RotateImage(h)
    End Sub

    Private Sub 行数ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 行数ToolStripMenuItem.Click
        Dim h As Int32
        ' Table_Row changes only for a positive integer; unparsable text, zero or negatives leave
        ' it as it was. The current value is offered as the default.
        If Int32.TryParse(InputBoxStr("设置表格行数(0,)", "行数", Table_Row.ToString(), Me.Font), h) Then If h > 0 Then Table_Row = h
    End Sub

    Private Sub 列数ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 列数ToolStripMenuItem.Click
        Dim h As Int32
        ' Same rule for Table_Col: only positive integers are stored.
        If Int32.TryParse(InputBoxStr("设置表格列数(0,)", "列数", Table_Col.ToString(), Me.Font), h) Then If h > 0 Then Table_Col = h
    End Sub

    Private Sub 开启ToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles 开启ToolStripMenuItem3.Click
        ' Mode 10 and the other single-shape tools below mark their shape as not yet started with
        ' Line_x = -1.
        If DrawType <> 10 And SelectLayerIndex <> -1 Then
            Call CloseDrawType()
            DrawType = 10
            开启ToolStripMenuItem3.Text = "关闭"
            Line_x = -1
            TimeLong = System.Environment.TickCount
        Else
            If DrawType = 10 Then
                开启ToolStripMenuItem3.Text = "开启"
                DrawType = 0
                Call NewDraw()
            End If
        End If
    End Sub

    Private Sub 闭合折线ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 闭合折线ToolStripMenuItem.Click
        ' The polyline label shows the current state, while the curve, fill and pie-fill toggles
        ' below show the state a further click would switch to.
        Line_IsClose = Not Line_IsClose
        If Line_IsClose Then
            闭合折线ToolStripMenuItem.Text = "闭合折线"
        Else
            闭合折线ToolStripMenuItem.Text = "非闭合折线"
        End If
    End Sub

    Private Sub 闭合曲线ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 闭合曲线ToolStripMenuItem.Click
        Curve_IsClose = Not Curve_IsClose
        If Curve_IsClose Then
            闭合曲线ToolStripMenuItem.Text = "非闭合曲线"
        Else
            闭合曲线ToolStripMenuItem.Text = "闭合曲线"
        End If
    End Sub

    Private Sub 纵横比ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 纵横比ToolStripMenuItem.Click
        Dim h As Double
        ' Circle_Rate is stored only when strictly between 0.01 and 100, so both end values are
        ' rejected.
        If Double.TryParse(InputBoxStr("纵轴长/横轴长的比值,范围(0.01,100)", "纵横比", Circle_Rate.ToString(), Me.Font), h) Then If h < 100 And h > 0.01 Then Circle_Rate = h
    End Sub

    Private Sub 开启ToolStripMenuItem4_Click(sender As Object, e As EventArgs) Handles 开启ToolStripMenuItem4.Click
        If DrawType <> 11 And SelectLayerIndex <> -1 Then
            Call CloseDrawType()
            DrawType = 11
            开启ToolStripMenuItem4.Text = "关闭"
            Line_x = -1
            TimeLong = System.Environment.TickCount
        Else
            If DrawType = 11 Then
                开启ToolStripMenuItem4.Text = "开启"
                DrawType = 0
                Call NewDraw()
            End If
        End If
    End Sub

    Private Sub 尖长ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 尖长ToolStripMenuItem.Click
        Dim h As Int32
        ' Arrow_Length accepts integers from 2 to 9999.
        If Int32.TryParse(InputBoxStr("设置箭头尖边长度(1,)", "尖长", Arrow_Length.ToString(), Me.Font), h) Then If h > 1 And h < 10000 Then Arrow_Length = h
    End Sub

    Private Sub 角度ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 角度ToolStripMenuItem.Click
        Dim h As Double
        ' Arrow_Angle is kept in radians but shown and entered in degrees: entering 30 stores 30 /
        ' 180 * π ≈ 0.5236, and the prompt converts it back to 30 for display. Any parsed value is
        ' converted and stored.
        If Double.TryParse(InputBoxStr("设置箭头偏离角度(°)", "角度", (Arrow_Angle / Math.PI * 180).ToString(), Me.Font), h) Then Arrow_Angle = h / 180 * Math.PI
    End Sub

    Private Sub 开启ToolStripMenuItem5_Click(sender As Object, e As EventArgs) Handles 开启ToolStripMenuItem5.Click
        ' One menu item drives two arrow modes: isLineJianTou selects mode 12, which tracks its
        ' start through Line_x, otherwise mode 16, which collects a LinePoint list. Being in
        ' either mode counts as on, so the second click turns off whichever is active.
        If DrawType <> 12 And DrawType <> 16 And SelectLayerIndex <> -1 Then
            Call CloseDrawType()
            If isLineJianTou Then
                DrawType = 12
                Line_x = -1
            Else
                DrawType = 16
                ReDim LinePoint(0)
            End If
            开启ToolStripMenuItem5.Text = "关闭"
            TimeLong = System.Environment.TickCount
        Else
            If DrawType = 12 Or DrawType = 16 Then
                开启ToolStripMenuItem5.Text = "开启"
                DrawType = 0
                Call NewDraw()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking abandons the shape in progress without leaving the mode: Line_x tools get
    ''' -1, point-list tools (7, 9, 16) go back to one element, and the three-point tools 15 and 21
    ''' mark each slot's X as -1. Modes not listed, such as 0 and 8, are unaffected.
    ''' </summary>
    Private Sub PictureBox_PS_DoubleClick(sender As Object, e As EventArgs) Handles PictureBox_PS.DoubleClick
        Select Case DrawType
            Case 6
                Line_x = -1
            Case 7
                ReDim LinePoint(0)
            Case 9
                ReDim LinePoint(0)
            Case 10
                Line_x = -1
            Case 11
                Line_x = -1
            Case 12
                Line_x = -1
            Case 13
                Line_x = -1
            Case 14
                Line_x = -1
            Case 15
                ' Indexes 0 to 2 rely on LinePoint holding three elements, which the handlers for
                ' modes 15 and 21 set up with ReDim LinePoint(2).
                LinePoint(0).X = -1 : LinePoint(1).X = -1 : LinePoint(2).X = -1
            Case 16
                ReDim LinePoint(0)
            Case 17
                Line_x = -1
            Case 18
                Line_x = -1
            Case 19
                Line_x = -1
            Case 20
                Line_x = -1 : LinePoint(0).X = -1
            Case 21
                LinePoint(0).X = -1 : LinePoint(1).X = -1 : LinePoint(2).X = -1
        End Select
    End Sub

    Private Sub 开启ToolStripMenuItem6_Click(sender As Object, e As EventArgs) Handles 开启ToolStripMenuItem6.Click
        If DrawType <> 13 And SelectLayerIndex <> -1 Then
            Call CloseDrawType()
            DrawType = 13
            开启ToolStripMenuItem6.Text = "关闭"
            Line_x = -1
            TimeLong = System.Environment.TickCount
        Else
            If DrawType = 13 Then
                开启ToolStripMenuItem6.Text = "开启"
                DrawType = 0
                Call NewDraw()
            End If
        End If
    End Sub

    Private Sub 闭合图形填充ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 闭合图形填充ToolStripMenuItem.Click
        ' Line_Is_Fill is also read by the closed-curve branch of the curve tool.
        Line_Is_Fill = Not Line_Is_Fill
        If Line_Is_Fill Then
            闭合图形填充ToolStripMenuItem.Text = "闭合图形边框"
        Else
            闭合图形填充ToolStripMenuItem.Text = "闭合图形填充"
        End If
    End Sub

    Private Sub 开启ToolStripMenuItem7_Click(sender As Object, e As EventArgs) Handles 开启ToolStripMenuItem7.Click
        If DrawType <> 14 And SelectLayerIndex <> -1 Then
            Call CloseDrawType()
            DrawType = 14
            开启ToolStripMenuItem7.Text = "关闭"
            Line_x = -1
            TimeLong = System.Environment.TickCount
        Else
            If DrawType = 14 Then
                开启ToolStripMenuItem7.Text = "开启"
                DrawType = 0
                Call NewDraw()
            End If
        End If
    End Sub

    Private Sub 开启ToolStripMenuItem8_Click(sender As Object, e As EventArgs) Handles 开启ToolStripMenuItem8.Click
        If DrawType <> 20 And SelectLayerIndex <> -1 Then
            Call CloseDrawType()
            DrawType = 20
            开启ToolStripMenuItem8.Text = "关闭"
            ' Mode 20 resets both Line_x and the first point's X; unlike modes 15 and 21 it does
            ' not resize LinePoint, so the array must already hold at least one element.
            Line_x = -1 : LinePoint(0).X = -1
            TimeLong = System.Environment.TickCount
        Else
            If DrawType = 20 Then
                开启ToolStripMenuItem8.Text = "开启"
                DrawType = 0
                Call NewDraw()
            End If
        End If
    End Sub

    Private Sub 开启ToolStripMenuItem9_Click(sender As Object, e As EventArgs) Handles 开启ToolStripMenuItem9.Click
        If DrawType <> 21 And SelectLayerIndex <> -1 Then
            Call CloseDrawType()
            DrawType = 21
            开启ToolStripMenuItem9.Text = "关闭"
            ' Three slots are allocated and each X set to -1, meaning no point has been placed
            ' yet; the double-click handler resets them the same way.
            ReDim LinePoint(2) : LinePoint(0).X = -1 : LinePoint(1).X = -1 : LinePoint(2).X = -1
            TimeLong = System.Environment.TickCount
        Else
            If DrawType = 21 Then
                开启ToolStripMenuItem9.Text = "开启"
                DrawType = 0
                Call NewDraw()
            End If
        End If
    End Sub

    Private Sub 填充ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 填充ToolStripMenuItem1.Click
        Pie_Is_Fill = Not Pie_Is_Fill
        If Pie_Is_Fill Then
            填充ToolStripMenuItem1.Text = "非填充"
        Else
            填充ToolStripMenuItem1.Text = "填充"
        End If
    End Sub

    Private Sub 开启ToolStripMenuItem10_Click(sender As Object, e As EventArgs) Handles 开启ToolStripMenuItem10.Click
        If DrawType <> 15 And SelectLayerIndex <> -1 Then
            Call CloseDrawType()
            DrawType = 15
            开启ToolStripMenuItem10.Text = "关闭"
            ReDim LinePoint(2) : LinePoint(0).X = -1 : LinePoint(1).X = -1 : LinePoint(2).X = -1
            TimeLong = System.Environment.TickCount
        Else
            If DrawType = 15 Then
                开启ToolStripMenuItem10.Text = "开启"
                DrawType = 0
                Call NewDraw()
            End If
        End If
    End Sub

    Private Sub ToolStripMenuItem40_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem40.Click
        ' Copies the selected pixels of the current layer bitmap into BitCut, or sets BitCut to
        ' Nothing when the area is too small or outside the layer. Select_x2 <> -1 chooses the
        ' rectangle path; otherwise a polygon in Select_P with more than three points is used, and
        ' if neither holds BitCut is left unchanged.
        If SelectLayerIndex <> -1 Then
            Dim x1, y1, x2, y2, x, y As Int32
            If Select_x2 <> -1 Then
                ' The corners are ordered so x1 is the left edge and x2 the width, then shifted
                ' into layer coordinates and x2 turned back into the right edge. Example:
                ' Select_x1 = 150, Select_x2 = 110, Left_x = 100 gives x1 = 110 and width 40, then
                ' x1 = 10 and x2 = 50.
                If Select_x1 <= Select_x2 Then
                    x1 = Select_x1 : x2 = Select_x2 - x1
                Else
                    x1 = Select_x2 : x2 = Select_x1 - x1
                End If
                If Select_y1 <= Select_y2 Then
                    y1 = Select_y1 : y2 = Select_y2 - y1
                Else
                    y1 = Select_y2 : y2 = Select_y1 - y1
                End If
                x1 -= Layer(SelectLayerIndex).Left_x : y1 -= Layer(SelectLayerIndex).Top_y
                x2 += x1 : y2 += y1
                Dim v = Layer(SelectLayerIndex).bit(Layer(SelectLayerIndex).Bit_Current_Index)
                ' Rejection uses the unclamped edges: the area must overlap the bitmap and span at
                ' least 3 pixels before clamping, so a selection hanging off the edge can still
                ' produce a narrower strip.
                If x1 >= v.Width Or x2 <= 0 Or (x2 - x1) < 3 Then BitCut = Nothing : Exit Sub
                If y1 >= v.Height Or y2 <= 0 Or (y2 - y1) < 3 Then BitCut = Nothing : Exit Sub
                If x1 <= 0 Then x1 = 0
                If x2 >= v.Width Then x2 = v.Width - 1
                If y1 <= 0 Then y1 = 0
                If y2 >= v.Height Then y2 = v.Height - 1
                ' The edges were clamped to the last valid index, so both are inclusive and the
                ' size adds 1; the copy then runs pixel by pixel with GetPixel and SetPixel.
                BitCut = New Bitmap(x2 - x1 + 1, y2 - y1 + 1)
                For x = x1 To x2
                    For y = y1 To y2
                        BitCut.SetPixel(x - x1, y - y1, v.GetPixel(x, y))
                    Next
                Next
            ElseIf Select_P.Length > 3 Then
                With Layer(SelectLayerIndex)
                    ' The bounding box starts at the first point and grows; ElseIf is enough
                    ' because the minimum never exceeds the maximum, so no point can move both.
                    x1 = Select_P(0).X : y1 = Select_P(0).Y : x2 = x1 : y2 = y1
                    For x = 1 To Select_P.Length - 1
                        If Select_P(x).X > x2 Then
                            x2 = Select_P(x).X
                        ElseIf Select_P(x).X < x1 Then
                            x1 = Select_P(x).X
                        End If
                        If Select_P(x).Y > y2 Then
                            y2 = Select_P(x).Y
                        ElseIf Select_P(x).Y < y1 Then
                            y1 = Select_P(x).Y
                        End If
                    Next
                    ' The box is converted to layer coordinates as in the rectangle path, but here
                    ' the right and bottom edges are exclusive and clamped to the size of bit(0),
                    ' so BitCut is (x2 - x1) by (y2 - y1) with no +1.
                    x2 -= x1 : y2 -= y1 : x1 -= .Left_x : y1 -= .Top_y
                    x2 += x1 : y2 += y1
                    If x1 <= 0 Then x1 = 0
                    If x2 >= .bit(0).Width Then x2 = .bit(0).Width
                    If y1 <= 0 Then y1 = 0
                    If y2 >= .bit(0).Height Then y2 = .bit(0).Height
                    ' After clamping, boxes less than 3 pixels wide or tall are rejected.
                    If x1 + 3 > x2 Or y1 + 3 > y2 Then BitCut = Nothing : Exit Sub
                    BitCut = New Bitmap(x2 - x1, y2 - y1)
                    ' Select_P is shifted in place into layer coordinates for the mask, and is
                    ' shifted back once the mask has been filled.
                    For x = 0 To Select_P.Length() - 1
                        Select_P(x).X -= .Left_x
                        Select_P(x).Y -= .Top_y
                    Next
                    ' A mask the size of bit(0) is painted white and the polygon filled black on
                    ' it; any mask pixel whose ARGB differs from pure white counts as inside, so
                    ' partly covered edge pixels are copied too.
                    Dim v As New Bitmap(.bit(0).Width(), .bit(0).Height()), vF As Graphics = Graphics.FromImage(v), vR As Int32
                    SetHQForGraph(vF)
                    Dim vC As Color = Color.White : vR = vC.ToArgb()
                    vF.Clear(Color.White)
                    vF.FillPolygon(Brushes.Black, Select_P) : vF.Save()
                    For x = 0 To Select_P.Length() - 1
                        Select_P(x).X += .Left_x
                        Select_P(x).Y += .Top_y
                    Next
                    vF.Dispose()
                    Dim xT, yT As Int32, vC2 As Color
                    For xT = x1 To x2 - 1
                        For yT = y1 To y2 - 1
                            vC2 = v.GetPixel(xT, yT)
                            ' Pixels outside the polygon are not written and keep the new bitmap's
                            ' initial value.
                            If vC2.ToArgb <> vR Then BitCut.SetPixel(xT - x1, yT - y1, .bit(.Bit_Current_Index).GetPixel(xT, yT))
                        Next
                    Next
                    v.Dispose()
                End With
            End If
        End If
    End Sub

    Private Sub FormPS_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        ' Only file drops are accepted, as a copy; any other data gets DragDropEffects.None.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub FormPS_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim fileName() As String
            fileName = e.Data.GetData(DataFormats.FileDrop)
            Dim fi = 0
            ' While no layer exists, files are tried in order with NewFile until one opens;
            ' exceptions are swallowed, so a file that fails just moves on to the next. If layers
            ' already exist the loop does not run and every file goes to AppendFile.
            Do While (fi <= fileName.Length() - 1) And ListView_Layer.Items.Count() = 0
                Try
                    If ListView_Layer.Items.Count() = 0 Then NewFile(fileName(fi), False)
                Catch ex As Exception
                End Try
                fi += 1
            Loop
            ' The files after the one that opened are copied into v and appended together.
            ' Example: with three files where the first fails and the second opens, fi ends at 2
            ' and v holds only the third; if all fail, fi equals the length and nothing is
            ' appended.
            If fi <= fileName.Length() - 1 Then
                Dim v(0 To fileName.Length() - fi - 1) As String, vi As Int32 = 0
                Do While (fi <= fileName.Length() - 1)
                    v(vi) = fileName(fi) : vi += 1 : fi += 1
                Loop
                Call AppendFile(v)
            End If
        End If
    End Sub

    Private Sub 直线箭头ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 直线箭头ToolStripMenuItem.Click
        ' Choosing straight arrows disables this item and enables both curve-style items, leaving
        ' isLinesJianTou as it was. If mode 16 is active it is swapped for mode 12 at once,
        ' restarting with Line_x = -1.
        isLineJianTou = True : 曲线箭头ToolStripMenuItem.Enabled = True : 直线箭头ToolStripMenuItem.Enabled = False
        曲线箭头ToolStripMenuItem1.Enabled = True
        If DrawType = 16 Then
            Call CloseDrawType()
            DrawType = 12
            Line_x = -1
            TimeLong = System.Environment.TickCount
            开启ToolStripMenuItem5.Text = "关闭"
        End If
    End Sub

    Private Sub 曲线箭头ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 曲线箭头ToolStripMenuItem.Click
        ' The guard skips the switch when mode 16 is already active with isLinesJianTou True. True
        ' makes the finish handler join the points with DrawLines, while the next item's False
        ' makes it use DrawCurve. A running arrow mode restarts as mode 16 with a one-element
        ' point list.
        If DrawType <> 16 Or isLinesJianTou <> True Then
            isLineJianTou = False : isLinesJianTou = True : 曲线箭头ToolStripMenuItem.Enabled = False : 直线箭头ToolStripMenuItem.Enabled = True
            曲线箭头ToolStripMenuItem1.Enabled = True
            If DrawType = 12 Or DrawType = 16 Then
                Call CloseDrawType()
                DrawType = 16
                ReDim LinePoint(0)
                TimeLong = System.Environment.TickCount
                开启ToolStripMenuItem5.Text = "关闭"
            End If
        End If
    End Sub

    Private Sub 曲线箭头ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 曲线箭头ToolStripMenuItem1.Click
        ' Mirror of the previous handler for isLinesJianTou = False; it disables its own item and
        ' enables the other two.
        If DrawType <> 16 Or isLinesJianTou <> False Then
            isLineJianTou = False : isLinesJianTou = False : 曲线箭头ToolStripMenuItem.Enabled = True : 直线箭头ToolStripMenuItem.Enabled = True : 曲线箭头ToolStripMenuItem1.Enabled = False
            If DrawType = 12 Or DrawType = 16 Then
                Call CloseDrawType()
                DrawType = 16
                ReDim LinePoint(0)
                TimeLong = System.Environment.TickCount
                开启ToolStripMenuItem5.Text = "关闭"
            End If
        End If
    End Sub

    Private Sub 完毕绘制ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 完毕绘制ToolStripMenuItem.Click
        ' Finishes a multi-point arrow. As in the curve tool, the last LinePoint entry is dropped,
        ' points are shifted into layer coordinates, and drawing happens only if one lies strictly
        ' inside the bitmap. With two or fewer entries the click does nothing and the points are
        ' kept.
        If DrawType = 16 Then
            If LinePoint.Length() > 2 Then
                With Layer(SelectLayerIndex)
                    ReDim Preserve LinePoint(0 To LinePoint.Length() - 2)
                    Dim bv As Boolean = False
                    Dim w As Int32 = .bit(.Bit_Current_Index).Width()
                    Dim h As Int32 = .bit(.Bit_Current_Index).Height()
                    Dim index As Int32
                    For index = 0 To LinePoint.Length - 1
                        LinePoint(index).X -= .Left_x
                        LinePoint(index).Y -= .Top_y
                        If Not bv Then
                            If LinePoint(index).X > 0 And LinePoint(index).X < w Then
                                If LinePoint(index).Y > 0 And LinePoint(index).Y < h Then bv = True
                            End If
                        End If
                    Next
                    If bv Then
                        Dim g As Graphics = Nothing
                        Call NewBitAddLayer(Layer(SelectLayerIndex), g)
                        If isLinesJianTou Then
                            g.DrawLines(DrawLineColor, LinePoint)
                        Else
                            g.DrawCurve(DrawLineColor, LinePoint)
                        End If
                        ' The arrow head sits on the final segment: with four points after
                        ' trimming, index = 2 and Draw_Arrow gets points 2 and 3, using
                        ' Arrow_Length, Arrow_Angle and the same pen.
                        index = LinePoint.Length() - 2 : Draw_Arrow(g, LinePoint(index).X, LinePoint(index).Y, LinePoint(index + 1).X, LinePoint(index + 1).Y, Arrow_Length, Arrow_Angle, DrawLineColor, False)
                        g.Save()
                    End If
                End With
                ' After NewDraw, mode 16 is set again and the list cleared, so the next arrow can
                ' start without re-enabling the tool.
                Call NewDraw() : DrawType = 16 : ReDim LinePoint(0)
            End If
        End If
    End Sub

    Private Sub 开启ToolStripMenuItem11_Click(sender As Object, e As EventArgs) Handles 开启ToolStripMenuItem11.Click
        If DrawType <> 17 And SelectLayerIndex <> -1 Then
            Call CloseDrawType()
            DrawType = 17
            开启ToolStripMenuItem11.Text = "关闭"
            Line_x = -1
            TimeLong = System.Environment.TickCount
        Else
            If DrawType = 17 Then
                开启ToolStripMenuItem11.Text = "开启"
                DrawType = 0
                Call NewDraw()
            End If
        End If
    End Sub

    Private Sub 两端半径ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 两端半径ToolStripMenuItem.Click
        Dim h As Int32
        ' KuoHao_r, like KuoHao_r2 below, takes integers of 4 or more; anything else leaves it
        ' unchanged.
        If Int32.TryParse(InputBoxStr("括号半径>3", "半径", KuoHao_r.ToString(), Me.Font), h) Then If h > 3 Then KuoHao_r = h
    End Sub

    Private Sub 中间半径ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 中间半径ToolStripMenuItem.Click
        Dim h As Int32
        If Int32.TryParse(InputBoxStr("括号半径>3", "半径", KuoHao_r2.ToString(), Me.Font), h) Then If h > 3 Then KuoHao_r2 = h
    End Sub

    Private Sub 角度ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles 角度ToolStripMenuItem2.Click
        Dim h As Double
        ' The angle must lie strictly between 0 and 180 and is stored in degrees, unlike
        ' Arrow_Angle.
        If Double.TryParse(InputBoxStr("设置角度(0,180)", "角度", PingXingSiBianXing_Angle.ToString(), Me.Font), h) Then If h < 180 And h > 0 Then PingXingSiBianXing_Angle = h
    End Sub

    Private Sub 开启ToolStripMenuItem12_Click(sender As Object, e As EventArgs) Handles 开启ToolStripMenuItem12.Click
        If DrawType <> 18 And SelectLayerIndex <> -1 Then
            Call CloseDrawType()
            DrawType = 18
            开启ToolStripMenuItem12.Text = "关闭"
            Line_x = -1
            TimeLong = System.Environment.TickCount
        Else
            If DrawType = 18 Then
                开启ToolStripMenuItem12.Text = "开启"
                DrawType = 0
                Call NewDraw()
            End If
        End If
    End Sub

    Private Sub 开启ToolStripMenuItem13_Click(sender As Object, e As EventArgs) Handles 开启ToolStripMenuItem13.Click
        If DrawType <> 19 And SelectLayerIndex <> -1 Then
            Call CloseDrawType()
            DrawType = 19
            开启ToolStripMenuItem13.Text = "关闭"
            Line_x = -1
            TimeLong = System.Environment.TickCount
        Else
            If DrawType = 19 Then
                开启ToolStripMenuItem13.Text = "开启"
                DrawType = 0
                Call NewDraw()
            End If
        End If
    End Sub

    Private Sub 半径ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 半径ToolStripMenuItem.Click
        Dim h As Int32
        ' DJSBX_r accepts any positive integer.
        If Int32.TryParse(InputBoxStr("半径>0", "角度", DJSBX_r.ToString(), Me.Font), h) Then If h > 0 Then DJSBX_r = h
    End Sub

    Private Sub 替换颜色容差ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 替换颜色容差ToolStripMenuItem.Click
        Dim h As Byte
        ' Byte.TryParse itself rejects anything outside 0 to 255, so every value that parses is
        ' stored without a further check.
        If Byte.TryParse(InputBoxStr("范围[0,255]", "颜色容差", replaceColorV.ToString(), Me.Font), h) Then replaceColorV = h
    End Sub
End Class
