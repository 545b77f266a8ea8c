' Draws shapes, measurement overlays and text for the form, keeps each layer's edit history, and
' composites the visible layers into the picture box. The shape and measurement routines only
' paint onto a Graphics supplied by the caller, reading shared pens, brushes, fill flags and scale
' factors from form fields. Get_Pie_Direction updates Pie_Position and Pie_N as the pointer moves,
' and DrawPie and Draw_Test_Angle read Pie_N to pick the sweep direction. Rotation, zoom and
' committed text push a new bitmap onto the layer's Bit array at Bit_Current_Index and then call
' NewDraw, which rebuilds bit0 and the displayed image; text previews copy that bit0, so NewDraw
' must have run first.
Imports MathSword
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Math
Imports System.IO

Partial Public Class FormPS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes into (x0, y0) a vector perpendicular to the segment from (x1, y1) to (x2, y2), with
    ''' isNeg choosing the side: for a segment direction of (3, 4), isNeg gives (4, -3) and
    ''' otherwise (-4, 3). Only the outputs change.
    ''' </summary>
    Private Sub Ratotion(ByRef x1 As Integer, ByRef y1 As Integer, ByRef x2 As Integer, ByRef y2 As Integer, ByRef x0 As Integer, ByRef y0 As Integer, ByVal isNeg As Boolean)
        If isNeg Then
            x0 = y2 - y1
            y0 = x1 - x2
        Else
            x0 = y1 - y2
            y0 = x2 - x1
        End If
    End Sub
    ''' <summary>
    ''' Tracks which way the point (x3, y3) has circled the centre (x1, y1) by counting quadrant
    ''' crossings in Pie_N. Nothing changes while the point stays in the quadrant stored in
    ''' Pie_Position, so Pie_Position must already hold the starting quadrant for the first crossing
    ''' to count correctly.
    ''' </summary>
    Private Sub Get_Pie_Direction(ByRef x1 As Integer, ByRef y1 As Integer, ByRef x3 As Integer, ByRef y3 As Integer)
        Dim x As Double, y As Double
        Dim p1 As Byte
        x = x3 - x1
        y = y3 - y1

        p1 = Get_Pie_Position(x, y)
        If p1 = Pie_Position Then Exit Sub
        ' Steps 2→1, 3→2, 4→3 and 1→4 add one; any other change, including a diagonal jump across
        ' two quadrants, subtracts one. Example: with Pie_Position 1 and Pie_N 0, a move to x ≥ 0,
        ' y < 0 gives p1 = 4, so Pie_N becomes 1.
        Select Case p1
            Case 1
                If Pie_Position = 2 Then Pie_N += 1 Else Pie_N -= 1
            Case 2
                If Pie_Position = 3 Then Pie_N += 1 Else Pie_N -= 1
            Case 3
                If Pie_Position = 4 Then Pie_N += 1 Else Pie_N -= 1
            Case 4
                If Pie_Position = 1 Then Pie_N += 1 Else Pie_N -= 1
        End Select
        ' After four steps in one direction the count wraps back to ±1 and keeps its sign, so only
        ' the sign of Pie_N carries meaning for the sweep direction.
        If Pie_N = -5 Then Pie_N = -1
        If Pie_N = 5 Then Pie_N = 1
        Pie_Position = p1
    End Sub
    ''' <summary>
    ''' Quadrants as returned: 1 for x ≥ 0, y ≥ 0; 2 for x &lt; 0, y ≥ 0; 3 for x &lt; 0, y &lt; 0;
    ''' 4 for x ≥ 0, y &lt; 0. A point on an axis goes to the side that includes zero.
    ''' </summary>
    Private Function Get_Pie_Position(ByRef x As Double, ByRef y As Double) As Byte
        If x >= 0 Then
            '1或3
            If y >= 0 Then
                Return 1
            Else
                Return 4
            End If
        Else
            '2或4
            If y >= 0 Then
                Return 2
            Else
                Return 3
            End If
        End If
    End Function
    ''' <summary>
    ''' Draws a pie centred at (x1, y1) whose radius is the distance to (x3, y3), starting on the
    ''' ray towards (x2, y2) and ending on the ray towards (x3, y3); Pie_Is_Fill picks filled or
    ''' outlined, and the optional label shows the sweep in degrees.
    ''' </summary>
    Private Sub DrawPie(ByRef x1 As Integer, ByRef y1 As Integer, ByRef x2 As Integer, ByRef y2 As Integer, ByRef x3 As Integer, ByRef y3 As Integer, ByRef g As Graphics, ByRef IsShowAngle As Boolean)
        ' Squared distance first; a zero radius is raised to 1 so the bounding rectangle never has
        ' zero size. Example: an offset of (30, 40) gives 2500, then a radius of 50.
        Dim r As Integer = CInt((y3 - y1) ^ 2 + (x3 - x1) ^ 2)
        Dim angle1 As Double, angle2 As Double
        If r = 0 Then
            r = 1
        Else
            r = CInt(Sqrt(r))
        End If
        ' Atan2 on screen coordinates, where y grows downward, yields clockwise degrees, the same
        ' convention Graphics pie angles use; angle2 is the raw sweep between the two rays and
        ' stays within ±360.
        angle1 = Atan2(y2 - y1, x2 - x1) / PI * 180
        angle2 = Atan2(y3 - y1, x3 - x1) / PI * 180 - angle1

        ' The sign of Pie_N forces the sweep direction so the wedge follows the way the pointer
        ' circled: with angle1 = 10 and the third ray at 100, angle2 is 90, which becomes -270
        ' when Pie_N > 0. When Pie_N is 0 the raw value stays.
        If Pie_N > 0 Then
            If angle2 > 0 Then
                angle2 -= 360
            End If
        ElseIf Pie_N < 0 Then
            If angle2 < 0 Then
                angle2 += 360
            End If
        End If
        If Pie_Is_Fill Then
            g.FillPie(DrawLineFill, New Rectangle(x1 - r, y1 - r, r + r, r + r), angle1, angle2)
        Else
            g.DrawPie(DrawLineColor, New RectangleF(x1 - r, y1 - r, r + r, r + r), angle1, angle2)
        End If
        If IsShowAngle Then
            ' The label sits 4 pixels right of the point when the point is right of the centre,
            ' otherwise right-aligned 4 pixels to its left, and in both cases 16 pixels higher.
            If x3 >= x1 Then
                g.DrawString(Math.Abs(angle2).ToString & "°", Font, DrawLineFill, x3 + 4, y3 - 16)
            Else
                Dim fm As New StringFormat
                fm.Alignment = StringAlignment.Far
                g.DrawString(Math.Abs(angle2).ToString & "°", Font, DrawLineFill, x3 - 4, y3 - 16, fm)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Optionally outlines the triangle through the three points, then asks CalCircleCenterAndR for
    ''' the circle through them and, when it returns True, draws that circle and/or a text block
    ''' with its radius, circumference, area and centre.
    ''' </summary>
    Private Sub Draw_Test_Circle(ByRef x1 As Integer, ByRef y1 As Integer, ByRef x2 As Integer, ByRef y2 As Integer, ByRef x3 As Integer, ByRef y3 As Integer, ByRef g As Graphics, ByVal isShowCircle As Boolean, ByVal isShowTip As Boolean, ByVal isDrawLine As Boolean)
        Dim cx As Double, cy As Double, cr As Double
        If isDrawLine Then
            g.DrawLine(DrawLineColor, x1, y1, x2, y2)
            g.DrawLine(DrawLineColor, x1, y1, x3, y3)
            g.DrawLine(DrawLineColor, x2, y2, x3, y3)
        End If
        ' As read here, the first output holds the radius and the next two hold the centre x and
        ' y; the ellipse box is the centre minus the rounded radius, with a side of twice that
        ' radius. Example: radius 20 and centre (100, 60) give a 40×40 box at (80, 40).
        If CalCircleCenterAndR(x1, y1, x2, y2, x3, y3, cx, cy, cr) Then
            If isShowCircle Then
                Dim r As Integer = CInt(cx)
                Dim x As Integer = CInt(cy - r)
                Dim y As Integer = CInt(cr - r)
                r += r
                g.DrawEllipse(DrawLineColor, x, y, r, r)
            End If
            If isShowTip Then
                ' Scaling happens after the circle is drawn, so the drawing stays in pixels while
                ' the text shows values multiplied by Test_Length_Rate.
                cx *= Test_Length_Rate
                cy *= Test_Length_Rate
                cr *= Test_Length_Rate
                ' The text is anchored at the triangle's centroid; x uses integer division and y
                ' rounds a Double division, so the two can differ by a pixel.
                Dim point As New Point((x1 + x2 + x3) \ 3, CInt((y1 + y2 + y3) / 3))
                g.DrawString("半径 = " & cx.ToString & vbCrLf &
                             "周长 = " & (2 * PI * cx).ToString & vbCrLf &
                             "面积 = " & (PI * cx * cx).ToString & vbCrLf &
                             "圆心 = (" & cy.ToString & ", " & cr.ToString & ")", Font, DrawLineFill, point)
            End If

        End If
    End Sub
    ''' <summary>
    ''' Draws the two arms from the vertex (x1, y1), labels the angle between them at (x3, y3) and
    ''' marks it with a filled wedge, using the same Pie_N sweep rule as DrawPie.
    ''' </summary>
    Private Sub Draw_Test_Angle(ByRef x1 As Integer, ByRef y1 As Integer, ByRef x2 As Integer, ByRef y2 As Integer, ByRef x3 As Integer, ByRef y3 As Integer, ByRef g As Graphics)
        Dim w1 As Integer, w2 As Integer
        Dim angle1, angle2 As Double
        g.DrawLine(DrawLineColor, x1, y1, x2, y2)
        g.DrawLine(DrawLineColor, x1, y1, x3, y3)
        ' The wedge radius is half the shorter arm, at least 10 pixels: arms of 100 and 60 pixels
        ' give 30, and arms of 12 and 15 give 10.
        w1 = (y2 - y1) ^ 2 + (x2 - x1) ^ 2
        w2 = (y3 - y1) ^ 2 + (x3 - x1) ^ 2
        If w1 > w2 Then w1 = w2
        w1 = CInt(Sqrt(w1) * 0.5)
        If w1 < 10 Then w1 = 10
        angle1 = Atan2(y2 - y1, x2 - x1) / PI * 180
        angle2 = Atan2(y3 - y1, x3 - x1) / PI * 180 - angle1

        If Pie_N > 0 Then
            If angle2 > 0 Then
                angle2 -= 360
            End If
        ElseIf Pie_N < 0 Then
            If angle2 < 0 Then
                angle2 += 360
            End If
        End If

        If x3 >= x1 Then
            g.DrawString(Math.Abs(angle2).ToString & "°", Font, DrawLineFill, x3 + 4, y3 - 16)
        Else
            Dim fm As New StringFormat
            fm.Alignment = StringAlignment.Far
            g.DrawString(Math.Abs(angle2).ToString & "°", Font, DrawLineFill, x3 - 4, y3 - 16, fm)
        End If
        g.FillPie(DrawLineFill, New Rectangle(x1 - w1, y1 - w1, w1 + w1, w1 + w1), angle1, angle2)
    End Sub
    ''' <summary>
    ''' Draws the segment and labels its end with the length scaled by Test_Length_Rate; a 3-4
    ''' offset with a rate of 2 shows 10. The label follows the same left/right placement rule as
    ''' the angle labels.
    ''' </summary>
    Private Sub Draw_Test_Length(ByRef x1 As Integer, ByRef y1 As Integer, ByRef x2 As Integer, ByRef y2 As Integer, ByRef g As Graphics)
        Dim len As Double = Sqrt((x1 - x2) ^ 2 + 1 * (y1 - y2) ^ 2) * Test_Length_Rate
        g.DrawLine(DrawLineColor, x1, y1, x2, y2)
        If x2 >= x1 Then
            g.DrawString(len.ToString, Font, DrawLineFill, x2 + 4, y2 - 16)
        Else
            Dim fm As New StringFormat
            fm.Alignment = StringAlignment.Far
            g.DrawString(len.ToString, Font, DrawLineFill, x2 - 4, y2 - 16, fm)
        End If
    End Sub
    ''' <summary>
    ''' Uses the corners as given, with no reordering, so width and height come out negative when
    ''' (x2, y2) lies left of or above (x1, y1).
    ''' </summary>
    Private Sub DrawRecgent(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByRef g As Graphics)
        If Line_Is_Fill Then
            g.FillRectangle(DrawLineFill, x1, y1, x2 - x1, y2 - y1)
        Else
            g.DrawRectangle(DrawLineColor, x1, y1, x2 - x1, y2 - y1)
        End If
    End Sub
    ''' <summary>
    ''' Draws a diamond whose horizontal diagonal runs from (x1, y1) to (x2, y1) and whose vertical
    ''' diagonal runs through mx from y2 to its mirror my. The fill uses DrawLineFill; the outline
    ''' uses the passed pen.
    ''' </summary>
    Private Sub DrawDiamond(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByRef g As Graphics, ByRef pe As Pen)
        Dim mx As Integer = CInt((x1 + x2) / 2)
        ' Reflects y2 across y1 so the diamond is symmetric about the horizontal diagonal: y1 = 50
        ' and y2 = 80 give my = 20.
        Dim my As Integer = y1 + y1 - y2

        If Line_Is_Fill Then
            Dim p(3) As Point
            p(0).X = x1
            p(0).Y = y1
            p(1).X = mx
            p(1).Y = my
            p(2).X = x2
            p(2).Y = y1

            p(3).X = mx
            p(3).Y = y2
            g.FillPolygon(DrawLineFill, p)
        Else
            g.DrawLine(pe, x1, y1, mx, y2)
            g.DrawLine(pe, x1, y1, mx, my)
            g.DrawLine(pe, x2, y1, mx, y2)
            g.DrawLine(pe, x2, y1, mx, my)
        End If
    End Sub
    ''' <summary>
    ''' Undoes the on-screen state of the current drawing mode before DrawType returns to 0; for the
    ''' menu-driven modes it restores the matching menu item's caption.
    ''' </summary>
    Private Sub CloseDrawType()
        Select Case DrawType
            Case 1
                CheckBox_Color.Checked = False
            Case 2
                ' A rectangle selection whose second corner was never set is abandoned by clearing
                ' its first corner as well; -1 marks an unset coordinate.
                If Select_x2 = -1 Then Select_x1 = -1
            Case 3
                ' Shrinks the polygon selection to a single point, which the Select_P.Length > 2
                ' checks in NewDraw and DrawText treat as no polygon.
                ReDim Select_P(0)
            Case 6 : 开启ToolStripMenuItem.Text = "开启"
            Case 7 : 开启ToolStripMenuItem1.Text = "开启"
            Case 9 : 开启ToolStripMenuItem2.Text = "开启"
            Case 10 : 开启ToolStripMenuItem3.Text = "开启"
            Case 11 : 开启ToolStripMenuItem4.Text = "开启"
            Case 12 : 开启ToolStripMenuItem5.Text = "开启"
            Case 13 : 开启ToolStripMenuItem6.Text = "开启"
            Case 14 : 开启ToolStripMenuItem7.Text = "开启"
            Case 15 : 开启ToolStripMenuItem10.Text = "开启"
            Case 16 : 开启ToolStripMenuItem5.Text = "开启"
            Case 17 : 开启ToolStripMenuItem11.Text = "开启"
            Case 18 : 开启ToolStripMenuItem12.Text = "开启"
            Case 19 : 开启ToolStripMenuItem13.Text = "开启"
            Case 20 : 开启ToolStripMenuItem8.Text = "开启"
            Case 21 : 开启ToolStripMenuItem9.Text = "开启"
            Case 22 : 开启ToolStripMenuItem14.Text = "开启"
            Case 23 : 开启ToolStripMenuItem15.Text = "开启"
            Case 24 : 开启ToolStripMenuItem16.Text = "开启"
            Case 25 : 开启ToolStripMenuItem17.Text = "开启"
        End Select
        DrawType = 0
    End Sub
    ''' <summary>
    ''' Draws a grid over the box spanned by the two corners: Table_Col + 1 vertical and Table_Row +
    ''' 1 horizontal lines, borders included. Both counts must be at least 1 because they divide the
    ''' box size.
    ''' </summary>
    Private Sub DrawTable(ByRef g As Graphics, ByRef x1 As Integer, ByRef y1 As Integer, ByRef x2 As Integer, ByRef y2 As Integer, ByRef pe As Pen)
        Dim tx1, ty1, tx2, ty2 As Integer, t As Double, la As Double, t2 As Integer
        If x1 < x2 Then
            tx1 = x1
            tx2 = x2 - x1
        Else
            tx1 = x2
            tx2 = x1 - x2
        End If
        If y1 < y2 Then
            ty1 = y1
            ty2 = y2 - y1
        Else
            ty1 = y2
            ty2 = y1 - y2
        End If
        ' The spacing is kept as a Double and each line position is rounded separately, so
        ' rounding error doesn't build up: a width of 100 with 3 columns puts lines at 0, 33, 67
        ' and 100.
        la = tx2 / Table_Col
        t = tx1
        For p = 0 To Table_Col
            t2 = CInt(t)
            t += la
            g.DrawLine(pe, t2, y1, t2, y2)
        Next
        la = ty2 / Table_Row
        t = ty1
        For p = 0 To Table_Row
            t2 = CInt(t)
            t += la
            g.DrawLine(pe, x1, t2, x2, t2)
        Next
        g.Save()
    End Sub
    ''' <summary>
    ''' Outlines a point marker of the given type centred on (x, y); the half-size is drawPointSize_
    ''' halved with integer division, with a floor of 1, so sizes of 0 or 1 still draw. Types
    ''' outside 1 to 4 draw nothing.
    ''' </summary>
    Private Sub DrawPoint25(ByRef g As Graphics, ByVal type As Byte, ByVal x As Integer, ByVal y As Integer, ByVal psize As Integer, ByRef pen As Pen)
        Dim size As Integer = drawPointSize_ \ 2
        If size = 0 Then size = 1
        Select Case type
            Case 1 '圆
                g.DrawEllipse(pen, x - size, y - size, size + size, size + size)
            Case 2 '菱形
                Dim p(3) As Point
                p(0).X = x - size : p(0).Y = y
                p(1).X = x : p(1).Y = y + size
                p(2).X = x + size : p(2).Y = y
                p(3).X = x : p(3).Y = y - size
                g.DrawPolygon(pen, p)
            Case 3 '方形
                g.DrawRectangle(pen, x - size, y - size, size + size, size + size)
            Case 4 '三角形
                Dim p(2) As Point
                ' Triangle: the apex is above (x, y) and the horizontal base below it spans 2 ×
                ' size.
                p(0).X = x : p(0).Y = CInt(y - 1.15470053837925 * size)
                p(1).X = x - size : p(1).Y = CInt(y + 0.577350269189626 * size)
                p(2).X = x + size : p(2).Y = p(1).Y
                g.DrawPolygon(pen, p)
        End Select
    End Sub
    ''' <summary>
    ''' Filled counterpart of the outline overload above, using the same size rule and vertex layout
    ''' so outlined and filled markers match.
    ''' </summary>
    Private Sub DrawPoint25(ByRef g As Graphics, ByVal type As Byte, ByVal x As Integer, ByVal y As Integer, ByVal psize As Integer, ByRef br As SolidBrush)
        Dim size As Integer = drawPointSize_ \ 2
        If size = 0 Then size = 1
        Select Case type
            Case 1 '圆
                g.FillEllipse(br, x - size, y - size, size + size, size + size)
            Case 2 '菱形
                Dim p(3) As Point
                p(0).X = x - size : p(0).Y = y
                p(1).X = x : p(1).Y = y + size
                p(2).X = x + size : p(2).Y = y
                p(3).X = x : p(3).Y = y - size
                g.FillPolygon(br, p)
            Case 3 '方形
                g.FillRectangle(br, x - size, y - size, size + size, size + size)
            Case 4 '三角形
                Dim p(2) As Point
                p(0).X = x : p(0).Y = CInt(y - 1.15470053837925 * size)
                p(1).X = x - size : p(1).Y = CInt(y + 0.577350269189626 * size)
                p(2).X = x + size : p(2).Y = p(1).Y
                g.FillPolygon(br, p)
        End Select

    End Sub
    ''' <summary>
    ''' Draws an ellipse centred on (x1, y1): the distance to (x2, y2) is the horizontal radius, and
    ''' Circle_Rate scales it into the vertical radius. A distance of 50 with a rate of 0.5 gives a
    ''' 100×50 box. Both radii are clamped to at least 1.
    ''' </summary>
    Private Sub DrawCircle(ByRef g As Graphics, ByRef x1 As Integer, ByRef y1 As Integer, ByRef x2 As Integer, ByRef y2 As Integer, ByRef pe As Pen)
        Dim dx As Integer, dy As Integer
        dx = CInt(Sqrt((x1 - x2) ^ 2 + (y1 - y2) ^ 2))
        dy = CInt(dx * Circle_Rate)
        If dx < 1 Then dx = 1
        If dy < 1 Then dy = 1
        If Line_Is_Fill Then
            g.FillEllipse(DrawLineFill, x1 - dx, y1 - dy, dx + dx, dy + dy)
        Else
            g.DrawEllipse(pe, x1 - dx, y1 - dy, dx + dx, dy + dy)
        End If
        g.Save()
    End Sub
    ''' <summary>
    ''' Rotates the selected layer's current bitmap by angle degrees into a new bitmap sized to the
    ''' rotated bounds, and pushes it as a new history step.
    ''' </summary>
    Private Sub RotateImage(ByVal angle As Double)
        If ListView_Layer.SelectedItems.Count = 0 Then Exit Sub
        Dim p = Layer(SelectLayerIndex)
        Dim path As New GraphicsPath
        Dim w As Integer = p.Bit(p.Bit_Current_Index).Width
        Dim h As Integer = p.Bit(p.Bit_Current_Index).Height

        ' The rectangle is 2 pixels larger than the bitmap on each axis; its bounds after rotation
        ' by m give the new bitmap size, and their X and Y can be negative.
        path.AddRectangle(New RectangleF(0, 0, w + 2, h + 2))
        Dim m As New Drawing2D.Matrix()
        m.Rotate(angle)
        Dim rect As RectangleF = path.GetBounds(m)
        w = CInt(rect.Width) : h = CInt(rect.Height)
        If w >= 2 And h >= 2 Then
            Dim bmp As New Bitmap(w, h)
            Dim g As Graphics = Graphics.FromImage(bmp)
            SetHQForGraph(g)

            ' With the default prepend order the rotation applies first and the shift by (-X, -Y)
            ' second, moving the whole rotated image into positive coordinates.
            g.TranslateTransform(-rect.X, -rect.Y)
            g.RotateTransform(angle)
            ' Set after SetHQForGraph, so this interpolation mode holds for the draw whatever that
            ' helper sets.
            g.InterpolationMode = InterpolationMode.NearestNeighbor
            g.DrawImageUnscaled(p.Bit(p.Bit_Current_Index), 0, 0)
            g.Dispose()
            ' History push: advancing Bit_Current_Index and setting Bit_Max_Index to it drops any
            ' redo steps beyond the current one.
            p.Bit_Current_Index += 1
            p.Bit_Max_Index = p.Bit_Current_Index

            ' The array grows by 16 slots when the new index falls one past its end.
            If p.Bit.Length = p.Bit_Current_Index Then ReDim Preserve p.Bit(p.Bit_Current_Index + 16)
            p.Bit(p.Bit_Current_Index) = bmp

            ' The picture box only grows here; it never shrinks.
            If PictureBox_PS.Width < w Then PictureBox_PS.Width = w
            If PictureBox_PS.Height < h Then PictureBox_PS.Height = h

            If p.IsVisible Then NewDraw()
        End If
    End Sub
    ''' <summary>
    ''' Pushes a copy of the layer's current bitmap as a new history step and returns, through g, a
    ''' Graphics on that copy; the caller owns g and must dispose it. Here growth triggers whenever
    ''' the index reaches or passes the array length.
    ''' </summary>
    Private Sub NewBitAddLayer(ByRef p As Class_PS, ByRef g As Graphics)
        p.Bit_Current_Index += 1
        p.Bit_Max_Index = p.Bit_Current_Index
        If p.Bit.Length <= p.Bit_Current_Index Then ReDim Preserve p.Bit(p.Bit.Length + 16)
        p.Bit(p.Bit_Current_Index) = New Bitmap(p.Bit(p.Bit_Current_Index - 1))
        g = Graphics.FromImage(p.Bit(p.Bit_Current_Index))
        SetHQForGraph(g)
    End Sub
    ''' <summary>
    ''' Scales the selected layer's current bitmap by zoomK into a new history step. The scaled axes
    ''' follow whichever of the three zoom menu items is disabled, which marks the active mode.
    ''' </summary>
    Private Sub ZoomP(ByVal zoomK As Double)
        If ListView_Layer.SelectedItems.Count = 0 Then Exit Sub
        Dim p = Layer(ListView_Layer.SelectedItems(0).Index)
        Dim w As Integer = p.Bit(p.Bit_Current_Index).Width
        Dim h As Integer = p.Bit(p.Bit_Current_Index).Height

        If Not 纵横向缩放ToolStripMenuItem.Enabled Then '纵横向缩放
            w = CInt(w * zoomK)
            h = CInt(h * zoomK)
        ElseIf Not 紧纵向缩放ToolStripMenuItem.Enabled Then '紧纵向缩放
            h = CInt(h * zoomK)
        Else '紧横向缩放
            w = CInt(w * zoomK)
        End If

        ' Both sides must end up between 3 and 99999 pixels; otherwise nothing changes and a
        ' message box appears. Example: 400×300 with zoomK 1.5 on both axes gives 600×450.
        If w > 2 And h > 2 And w < 100000 And h < 100000 Then
            Dim bmp As New Bitmap(w, h)
            Dim g As Graphics = Graphics.FromImage(bmp)
            SetHQForGraph(g)

            g.DrawImage(p.Bit(p.Bit_Current_Index), 0, 0, w, h)
            g.Save()
            g.Dispose()
            p.Bit_Current_Index += 1
            p.Bit_Max_Index = p.Bit_Current_Index

            If p.Bit.Length = p.Bit_Current_Index Then ReDim Preserve p.Bit(p.Bit_Current_Index + 16)
            p.Bit(p.Bit_Current_Index) = bmp

            If PictureBox_PS.Width < w Then PictureBox_PS.Width = w
            If PictureBox_PS.Height < h Then PictureBox_PS.Height = h

            If p.IsVisible Then NewDraw()
        Else
            MessageBox.Show("缩放超出范围")
        End If
    End Sub
    ''' <summary>
    ''' Draws s rotated by angle about its top-left anchor. With IsFinial it commits the text to a
    ''' new history step of the selected layer and redraws; otherwise it shows a preview on a copy
    ''' of bit0 without touching any layer.
    ''' </summary>
    Public Sub DrawText(ByVal s As String, ByRef tfont As Font, ByRef br As SolidBrush, ByVal x As Integer, ByVal y As Integer, ByVal angle As Single, ByRef IsFinial As Boolean)
        Dim f As New StringFormat
        f.Alignment = StringAlignment.Near
        f.LineAlignment = StringAlignment.Near
        If IsFinial Then
            Dim p = Layer(SelectLayerIndex) : Dim tbmp = p.Bit(0)
            Dim g As Graphics = Graphics.FromImage(p.Bit(p.Bit_Current_Index))
            Dim d As SizeF = g.MeasureString(s, tfont)
            SetHQForGraph(g)
            Dim x1, x2, y1, y2 As Integer
            ' Converts the anchor from canvas to layer coordinates and uses the measured,
            ' unrotated text size for the far corner.
            x1 = x - p.Left_x : y1 = y - p.Top_y : x2 = CInt(x1 + d.Width) : y2 = CInt(y1 + d.Height)
            ' Commits only when that box overlaps the layer bitmap; otherwise no history step is
            ' added.
            If Not (x1 >= p.Bit(p.Bit_Current_Index).Width Or x2 <= 1 Or y1 >= p.Bit(p.Bit_Current_Index).Height Or y2 <= 1) Then
                ' The measuring Graphics is released before NewBitAddLayer replaces g with one on
                ' the new history copy; the Dispose after End If then releases whichever Graphics
                ' g holds.
                g.Dispose()
                NewBitAddLayer(p, g)

                ' Appended in this order (move (x1, y1) to the origin, rotate by -angle, move back),
                ' so the text turns about its anchor.
                g.TranslateTransform(-x1, -y1, MatrixOrder.Append)
                g.RotateTransform(-angle, MatrixOrder.Append)
                g.TranslateTransform(x1, y1, MatrixOrder.Append)

                g.DrawString(s, tfont, br, x1, y1, f)
            End If
            g.Dispose()
            ' Remembers the brush, angle and font used, and leaves text mode.
            TextColor = br : TextAngle = angle : TextFont = tfont : DrawType = 0
            NewDraw()
        Else
            ' Preview path: bit0 is the last composite from NewDraw, without selection outlines,
            ' so copying it lets each preview start clean.
            Application.DoEvents()
            Dim b As New Bitmap(bit0)
            Dim g As Graphics = Graphics.FromImage(b)
            SetHQForGraph(g)

            g.TranslateTransform(-x, -y, MatrixOrder.Append)
            g.RotateTransform(-angle, MatrixOrder.Append)
            g.TranslateTransform(x, y, MatrixOrder.Append)

            g.DrawString(s, tfont, br, x, y, f)

            ' The selection outline is redrawn over the text, the rectangle taking precedence over
            ' the polygon, as in NewDraw.
            If Not (Select_x1 = -1) And Not (Select_x2 = -1) Then
                g.DrawRectangle(SelectLine, Math.Min(Select_x1, Select_x2), Math.Min(Select_y1, Select_y2), Math.Abs(Select_x2 - Select_x1), Math.Abs(Select_y2 - Select_y1))
            ElseIf Select_P.Length > 2 Then
                g.DrawPolygon(SelectLine, Select_P)
            End If

            g.Save()

            ' When Image_Is_From_Layer is True the displayed image is bit0 itself, so disposing it
            ' would destroy the composite that later previews copy; otherwise the previous preview
            ' bitmap is released.
            If Not Image_Is_From_Layer Then PictureBox_PS.Image.Dispose()
            PictureBox_PS.Image = b
            Image_Is_From_Layer = False
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the composite: each visible layer's current bitmap is drawn at its Left_x/Top_y
    ''' offset onto a canvas the size of the picture box, in array order, so later layers cover
    ''' earlier ones. The result is kept in bit0 and shown, with any selection outline on a separate
    ''' copy.
    ''' </summary>
    Private Sub NewDraw()
        Dim bmp As New Bitmap(PictureBox_PS.Width, PictureBox_PS.Height)
        Dim g As Graphics = Graphics.FromImage(bmp)
        Dim r1, r2 As Rectangle, w, h As Integer
        Application.DoEvents()
        SetHQForGraph(g)
        For Each p In Layer
            If p.IsVisible Then
                w = p.Bit(p.Bit_Current_Index).Width
                h = p.Bit(p.Bit_Current_Index).Height
                ' Clips the copied part to the canvas: a 500-pixel-wide layer at Left_x 400 on an
                ' 800-pixel canvas copies only its left 400 columns.
                If w + p.Left_x > bmp.Width Then w = bmp.Width - p.Left_x
                If h + p.Top_y > bmp.Height Then h = bmp.Height - p.Top_y
                r1.Height = h : r1.Width = w : r1.X = 0 : r1.Y = 0
                r2.X = p.Left_x : r2.Y = p.Top_y : r2.Width = w : r2.Height = h

                g.DrawImage(p.Bit(p.Bit_Current_Index), r2, r1, GraphicsUnit.Pixel)
            End If
        Next
        g.Save()
        g.Dispose()
        bit0 = bmp

        ' The outline goes onto a copy so bit0 stays free of it; without a selection the shown
        ' image is bit0 itself, which Image_Is_From_Layer records for DrawText.
        If Not (Select_x1 = -1) And Not (Select_x2 = -1) Then
            bmp = New Bitmap(bit0)
            g = Graphics.FromImage(bmp)
            SetHQForGraph(g)
            g.DrawRectangle(SelectLine, Math.Min(Select_x1, Select_x2), Math.Min(Select_y1, Select_y2), Math.Abs(Select_x2 - Select_x1), Math.Abs(Select_y2 - Select_y1))

            g.Save()
            g.Dispose()
            Image_Is_From_Layer = False
        ElseIf Select_P.Length > 2 Then
            bmp = New Bitmap(bit0)
            g = Graphics.FromImage(bmp)
            SetHQForGraph(g)
            g.DrawPolygon(SelectLine, Select_P)

            g.Save()
            g.Dispose()
            Image_Is_From_Layer = False
        Else
            Image_Is_From_Layer = True
        End If
        PictureBox_PS.Image.Dispose()
        PictureBox_PS.Image = bmp
        GC.Collect()
    End Sub
    ''' <summary>
    ''' Puts a new layer built on b into the last slot of Layer, so the caller must already have
    ''' grown the array by one. b becomes history step 0, and the new layer becomes the only
    ''' selected item in the list.
    ''' </summary>
    Private Sub NewLayer(ByRef b As Bitmap)
        Dim p As New Class_PS
        Dim c As ListViewItem

        Layer(Layer.Length - 1) = p
        p.Bit(0) = b : p.IsVisible = True : p.Left_x = 0 : p.Top_y = 0 : p.Bit_Max_Index = 0 : p.Bit_Current_Index = 0

        For Each c In ListView_Layer.Items
            c.Selected = False
        Next

        ' The list caption is the layer count, which is the new layer's 1-based position.
        c = ListView_Layer.Items.Add(Layer.Length.ToString)
        c.Selected = True
        Dim a = 1, str = "图层1"
' Finds the first unused numbered name, checking every layer but the new one and restarting the
' scan after each clash: with the names ending in 1 and 2 taken, the result ends in 3.
LoopA:
        For w = 0 To Layer.Length - 2
            If Layer(w).LayerName = str Then
                a += 1 : str = "图层" & a.ToString : GoTo LoopA
            End If
        Next
        p.LayerName = str

        c.SubItems.Add(str) : c.SubItems.Add("√")

        ' Resizes the picture box to the largest current bitmap width and height among all layers,
        ' so unlike RotateImage and ZoomP this can shrink the canvas.
        Dim w1 As Integer = 0, h1 As Integer = 0

        For q = 0 To Layer.Length - 1
            If w1 < Layer(q).Bit(Layer(q).Bit_Current_Index).Width Then w1 = Layer(q).Bit(Layer(q).Bit_Current_Index).Width
            If h1 < Layer(q).Bit(Layer(q).Bit_Current_Index).Height Then h1 = Layer(q).Bit(Layer(q).Bit_Current_Index).Height
        Next
        PictureBox_PS.Width = w1 : PictureBox_PS.Height = h1
        SelectLayerIndex = Layer.Length - 1
        NewDraw()
        ListView_Layer.Focus()

    End Sub
End Class
