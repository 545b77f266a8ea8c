' Mouse handling and range logic for the chart control. A button press over an axis strip or the
' plot saves the starting range, a screen coordinate and a MouseType bit code. MoveX, MoveY, ZoomX
' and ZoomY use those saved values to turn the pointer's position into a new axis range, and
' MouseUp resets MouseType to 0. After an X change, FindIndex or FindIndexNoAdd narrow each line
' to the samples inside MinX..MaxX, the axis and lines are redrawn, and UpData comes last. The
' TimeAdd methods append samples in place to lines sharing one x array, keeping spare capacity
' past TimeAddIndex and drawing only the newest segment unless the window scrolls.
Imports System.Math
Imports System.Drawing.Drawing2D

Partial Public Class DrawCurve
    Inherits UserControl

    Private Sub Obj_MouseDown(sender As Object, e As MouseEventArgs) Handles P_Main.MouseDown
        ' No interaction happens before Lines(0) is set.
        If Lines(0) Is Nothing Then Exit Sub
        If e.Button = MouseButtons.Left Then
            ' Left button on the strip below the plot starts an X pan, and the strips left and
            ' right start a pan of that Y axis. Each saves the current range and the screen
            ' coordinate that MoveX or MoveY later subtract. MouseType 1 means X, 2 left Y and 4
            ' right Y.
            If e.Y > Bit_Draw_y + Bit_Draw_h Then
                If IsShowXAxis Then
                    MouseMax = MaxX
                    MouseMin = MinX
                    MouseType = 2 ^ 0
                    Mouse_xy = MousePosition.X
                    SystemTime = Environment.TickCount
                    Cursor = Cursors.SizeAll
                End If
            ElseIf e.X < Bit_Draw_x Then
                If IsShowLeftYAxis Then
                    MouseMax = MaxYLeft
                    MouseMin = MinYLeft
                    MouseType = 2 ^ 1
                    Mouse_xy = MousePosition.Y
                    SystemTime = Environment.TickCount
                    Cursor = Cursors.SizeAll
                End If
            ElseIf e.X > Bit_Draw_x + Bit_Draw_w Then
                If IsShowRightYAxis Then
                    MouseMax = MaxYRight
                    MouseMin = MinYRight
                    MouseType = 2 ^ 2
                    Mouse_xy = MousePosition.Y
                    SystemTime = Environment.TickCount
                    Cursor = Cursors.SizeAll
                End If
            Else
                ' Inside the plot a movable marker line has priority. MouseMin keeps its first x
                ' or y coordinate, and MouseType becomes 132 for a horizontal move or 134 for a
                ' vertical one. The handler returns whenever IsMoveXY is set, even if the marker
                ' is hidden.
                If IsMoveXY Then
                    If MoveXY_Line.IsShowLine Then
                        If IsMoveX Then
                            MouseMin = MoveXY_Line.x(0)
                            MouseType = 2 ^ 7 + 2 ^ 2
                            Mouse_xy = MousePosition.X
                        Else
                            MouseMin = MoveXY_Line.y(0)
                            MouseType = 2 ^ 7 + 2 ^ 2 + 2 ^ 1
                            Mouse_xy = MousePosition.Y
                        End If
                        SystemTime = Environment.TickCount
                        Cursor = Cursors.SizeAll
                    End If
                    Exit Sub
                End If


                ' Path mode appends the click and bubbles it left until points are ordered by X.
                ' The earlier points are already sorted, so one backward pass with an early exit
                ' is enough. Mouse_xy is only a swap temporary. Example: X values 10, 40 plus a
                ' click at 25 swap once to give 10, 25, 40.
                If IsPath Then
                    PathIndex += 1
                    ReDim Preserve PathPoint(PathIndex)
                    PathPoint(PathIndex).X = e.X
                    PathPoint(PathIndex).Y = e.Y
                    For i = PathIndex To 1 Step -1
                        If PathPoint(i).X < PathPoint(i - 1).X Then
                            Mouse_xy = PathPoint(i).X
                            PathPoint(i).X = PathPoint(i - 1).X
                            PathPoint(i - 1).X = Mouse_xy

                            Mouse_xy = PathPoint(i).Y
                            PathPoint(i).Y = PathPoint(i - 1).Y
                            PathPoint(i - 1).Y = Mouse_xy
                        Else
                            Exit For
                        End If
                    Next
                    UpData()
                    Exit Sub
                ElseIf IsSelectArea Then
                    ' Finds the shown selection whose start (i) or end (j) edge is nearest the
                    ' click, within 10 pixels. Mouse_xy starts at 64 as the best distance so far,
                    ' and entry 0 is skipped. A tie between one area's two edges picks the start.
                    ' MouseType 64 marks a start edge and 128 an end edge.
                    SelectIndex = 0
                    Mouse_xy = 64
                    For t = 1 To SelectArea.Length - 1     '筛选索引
                        Dim v As ClassSelect = SelectArea(t)
                        If v.IsShow Then
                            Dim a = Abs(e.X - v.i - Bit_Draw_x), b = Abs(e.X - v.j - Bit_Draw_x)
                            If a <= b Then   '选择最近的索引
                                If a <= 10 Then '当小于10个bit
                                    If a < Mouse_xy Then
                                        Mouse_xy = a
                                        SelectIndex = t
                                        MouseType = 2 ^ 6  '起点位置
                                    End If
                                End If
                            ElseIf b <= 10 Then
                                If b < Mouse_xy Then
                                    Mouse_xy = b
                                    SelectIndex = t
                                    MouseType = 2 ^ 7  '终点位置
                                End If
                            End If
                        End If
                    Next
                    ' SelectIndex is tested as a Boolean, so any found area counts. Mouse_xy
                    ' becomes an offset that, added to a later screen X, gives the pointer's X
                    ' inside the plot.
                    If SelectIndex Then
                        Cursor = Cursors.SizeWE
                        Mouse_xy = e.X - MousePosition.X - Bit_Draw_x
                        Exit Sub
                    End If
                End If

                ' Reached when no selection edge was hit. Value display uses code 81 (1+16+64),
                ' which MouseUp checks before calling FreeObjForm.
                If valueIsShow Then
                    MouseType = 2 ^ 0 + 2 ^ 4 + 2 ^ 6
                    FormShow()
                    SystemTime = Environment.TickCount
                    Cursor = Cursors.SizeWE
                End If
            End If
        ElseIf e.Button = MouseButtons.Right Then
            ' Right button on an axis strip within the plot's span starts a zoom. MouseMin stores
            ' the click's distance from the axis minimum in data units (pixels over the current
            ' zoom), which ZoomX or ZoomY keep under the pointer. Distances below 1e-6 are refused
            ' so the later division stays finite. Example: Zoom_X 2 and a click 100 pixels right
            ' of Bit_Draw_x give MouseMin 50. MouseType 8, 16 or 32 selects X, left Y or right Y.
            If e.Y > Bit_Draw_y + Bit_Draw_h And e.X > Bit_Draw_x And e.X < Bit_Draw_x + Bit_Draw_w Then '上
                If IsShowXAxis Then
                    MouseMin = (e.X - Bit_Draw_x) / Zoom_X
                    If MouseMin >= 0.000001 Then
                        MouseType = 2 ^ 3
                        SystemTime = Environment.TickCount
                        Cursor = Cursors.NoMove2D
                    End If
                End If
            ElseIf e.X < Bit_Draw_x And e.Y < Bit_Draw_y + Bit_Draw_h Then '左
                If IsShowLeftYAxis Then
                    MouseMin = (Bit_Draw_y + Bit_Draw_h - e.Y) / Zoom_Y_Left
                    If MouseMin >= 0.000001 Then
                        MouseType = 2 ^ 4
                        SystemTime = Environment.TickCount
                        Cursor = Cursors.NoMove2D
                    End If
                End If
            ElseIf e.X > Bit_Draw_x + Bit_Draw_w And IsShowRightYAxis And e.Y < Bit_Draw_y + Bit_Draw_h Then '右
                MouseMin = (Bit_Draw_y + Bit_Draw_h - e.Y) / Zoom_Y_Right
                If MouseMin >= 0.000001 Then
                    MouseType = 2 ^ 5
                    SystemTime = Environment.TickCount
                    Cursor = Cursors.NoMove2D
                End If
            End If
        End If
    End Sub

    Private Sub Obj_MouseUp(sender As Object, e As MouseEventArgs) Handles P_Main.MouseUp
        If Lines(0) Is Nothing Then Exit Sub
        ' Only the value-display drag (code 81) has a form to release. Every button-up resets
        ' MouseType and the cursor.
        If MouseType = 2 ^ 0 + 2 ^ 4 + 2 ^ 6 Then
            FreeObjForm()
        End If
        MouseType = 0
        Cursor = Cursors.Default
    End Sub

    Private Sub 透明ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 透明ToolStripMenuItem.Click
        ' The label layer is redrawn only while labels are shown.
        LabelBackColor = Color.Transparent
        If IsShowLabel Then DrawLabel() : UpData()
    End Sub

    Private Sub 设置ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 设置ToolStripMenuItem.Click
        Dim cd As New ColorDialog()
        cd.Color = LabelBackColor
        If cd.ShowDialog = Windows.Forms.DialogResult.OK Then
            LabelBackColor = cd.Color
            If IsShowLabel Then DrawLabel() : UpData()
        End If
    End Sub

    '查找最大最小值之间的一组数据,不多不少
    Private Sub FindIndexNoAdd(ByRef x() As Double, ByRef MaxX0 As Double, ByRef MinX0 As Double, ByRef StartIndex As Integer, ByRef EndIndex As Integer)
        ' Linear scan for x arrays in any order. StartIndex is the first and EndIndex the last
        ' sample inside MinX0..MaxX0, so samples between them may lie outside the range. While
        ' TimeAddLong is nonzero only slots up to TimeAddIndex - 1 are scanned, because
        ' TimeAddStart leaves spare slots beyond them. Example: x = 5, 1, 7, 3 with range 2..6
        ' gives 0 and 3.
        Dim D_HalfNum As Integer
        If TimeAddLong Then
            D_HalfNum = TimeAddIndex - 1
        Else
            D_HalfNum = x.Length - 1
        End If

        StartIndex = -1
        For i = 0 To D_HalfNum
            If x(i) >= MinX0 And x(i) <= MaxX0 Then
                StartIndex = i
                Exit For
            End If
        Next
        ' With no sample in range, both indices become 0 and the backward scan is skipped.
        If StartIndex = -1 Then
            StartIndex = 0
            EndIndex = 0
            Exit Sub
        End If

        For i = D_HalfNum To 0 Step -1
            If x(i) >= MinX0 And x(i) <= MaxX0 Then
                EndIndex = i
                Exit For
            End If
        Next
    End Sub

    '查找最大最小值之间的一组数据,需要在两遍补一个点，EndIndex≥StartIndex
    Private Sub FindIndex(ByRef x() As Double, ByRef MaxX0 As Double, ByRef MinX0 As Double, ByRef StartIndex As Integer, ByRef EndIndex As Integer)
        ' Range search for ascending x, limited to filled slots in the same way as FindIndexNoAdd.
        Dim D_HalfNum As Integer, i As Integer
        If TimeAddLong Then
            D_HalfNum = TimeAddIndex - 1
        Else
            D_HalfNum = x.Length - 1
        End If
        ' A window wholly left of the data collapses to index 0, and one wholly right to the last
        ' filled index.
        If MaxX0 <= x(0) Then StartIndex = 0 : EndIndex = 0 : Exit Sub
        If MinX0 >= x(D_HalfNum) Then StartIndex = D_HalfNum : EndIndex = D_HalfNum : Exit Sub
        If MinX0 <= x(0) Then
            StartIndex = 0
        Else
            ' Probes every 32nd index from 1, steps back 32 unless the first probe already
            ' matched, then walks forward to the first sample >= MinX0. Example: if index 65 is
            ' the first probe >= MinX0, the walk resumes at 33. The walk stops in bounds because
            ' MinX0 < x(D_HalfNum) was checked above.
            For i = 1 To D_HalfNum Step 2 ^ 5
                If x(i) >= MinX0 Then
                    Exit For
                End If
            Next
            If i = 1 Then Else i -= 2 ^ 5
            Do While x(i) < MinX0
                i += 1
            Loop
            StartIndex = i      '此处获得大于或等于MinX的第一个数据
        End If

        If MaxX0 >= x(D_HalfNum) Then
            EndIndex = D_HalfNum
        Else
            ' Mirror search downward from D_HalfNum - 1 in steps of 32, stepping back up unless
            ' the first probe matched, then walking down to the last sample <= MaxX0. MaxX0 > x(0)
            ' guarantees a stop.
            For i = D_HalfNum - 1 To 1 Step -1 * 2 ^ 5
                If x(i) <= MaxX0 Then
                    Exit For
                End If
            Next
            If i + 1 = D_HalfNum Then '回退 用于过度
            Else
                i += 2 ^ 5
            End If
            Do While x(i) > MaxX0
                i -= 1
            Loop    '得到小于或等于MaxX的最后一个数据
            EndIndex = i
        End If
        ' When no sample lies inside, the searches cross. Example: x = 0, 1, 2, 3 with range
        ' 2.3..2.7 gives Start 3 and End 2, so End is raised to Start.
        If EndIndex < StartIndex Then EndIndex = StartIndex
    End Sub

#Region "X轴的移动和缩放"


    '最大最小相等需固定
    Private Sub MoveX()
        ' Pointer travel in pixels over Zoom_X gives the shift in data units. It is subtracted so
        ' the curve follows the pointer. Example: Zoom_X 4 and a drag 40 pixels right lower MinX
        ' and MaxX by 10.
        Dim MoveXbit As Double = (MousePosition.X - Mouse_xy) / Zoom_X
        MaxX = MouseMax - MoveXbit
        MinX = MouseMin - MoveXbit

        ' Realigns X_Start to the first tick at or above MinX in whole X_Step moves, keeping the
        ' spacing. Example: X_Step 10, X_Start 30 and MinX 12 step down to 20, then stop because
        ' 10 < 12.
        If X_Start < MinX Then
            Do While X_Start < MinX
                X_Start += X_Step
            Loop
        Else
            MoveXbit = X_Start - X_Step    '避免相等的情况
            Do While MoveXbit >= MinX
                X_Start = MoveXbit
                MoveXbit = X_Start - X_Step
            Loop
        End If
        GetBitSize()
        Select Case DrawType
            Case 0
                ' With a shared x axis the visible range is found once on Lines(0) and copied to
                ' every line.
                If X_IsSame Then
                    Dim D_Line As ClassLine   '只有第一条是开的数据是准的
                    Dim D_HalfNum As Integer
                    If TimeAddLong Then
                        D_HalfNum = TimeAddIndex - 1
                    Else
                        D_HalfNum = Lines(0).x.Length - 1
                    End If

                    If X_Is_Incremental Then
                        FindIndex(Lines(0).x, MaxX, MinX, Lines(0).StartIndex, Lines(0).EndIndex)
                    Else
                        FindIndexNoAdd(Lines(0).x, MaxX, MinX, Lines(0).StartIndex, Lines(0).EndIndex)
                    End If
                    ' Widens the range by one sample on each side, within the filled data, so
                    ' segments crossing the plot edge are still drawn.
                    If Lines(0).StartIndex > 0 Then Lines(0).StartIndex -= 1
                    If Lines(0).EndIndex < D_HalfNum Then Lines(0).EndIndex += 1  '超出边界一格补点
                    For Each D_Line In Lines
                        D_Line.StartIndex = Lines(0).StartIndex
                        D_Line.EndIndex = Lines(0).EndIndex
                    Next
                    DrawAxis()
                    DrawLine_Same()
                Else
                    ' Otherwise each line is searched on its own x array, using that line's
                    ' X_Is_Incremental flag.
                    For Each D_Line In Lines
                        If D_Line.X_Is_Incremental Then
                            FindIndex(D_Line.x, MaxX, MinX, D_Line.StartIndex, D_Line.EndIndex)
                        Else
                            FindIndexNoAdd(D_Line.x, MaxX, MinX, D_Line.StartIndex, D_Line.EndIndex)
                        End If
                        If D_Line.StartIndex > 0 Then D_Line.StartIndex -= 1
                        If D_Line.EndIndex < D_Line.x.Length - 1 Then D_Line.EndIndex += 1  '超出边界一格补点
                    Next
                    DrawAxis()
                    DrawLine()
                End If
            Case 1
                DrawAxis()
                DrawMulLines(False)      '第一次调用时应先绘制坐标轴
            Case 2
                DrawAxis()
                DrawMulLines(True)      '第一次调用时应先绘制坐标轴
        End Select
        ' SelectIJ runs before DrawSelect because the X range moved.
        If IsSelectArea Then
            SelectIJ()
            DrawSelect()
        End If
        UpData()
    End Sub

    Private Sub MoveY(ByRef MaxY As Double, ByRef MinY As Double, ByRef Zoom As Double, ByRef Y_Start As Double, ByRef Y_Step As Double)
        ' The same pan for one Y axis; its fields are passed by reference so one method serves
        ' both axes. Screen Y grows downward, so the shift is added: dragging down raises MinY and
        ' MaxY.
        Dim MoveYbit As Double = (MousePosition.Y - Mouse_xy) / Zoom
        MaxY = MouseMax + MoveYbit
        MinY = MouseMin + MoveYbit
        ' Same tick realignment as in MoveX, using Y_Start and Y_Step.
        If Y_Start < MinY Then
            Do While Y_Start < MinY
                Y_Start += Y_Step
            Loop
        Else
            MoveYbit = Y_Start - Y_Step    '避免相等的情况
            Do While MoveYbit >= MinY
                Y_Start = MoveYbit
                MoveYbit = Y_Start - Y_Step
            Loop
        End If
        ' No index search is needed, because StartIndex and EndIndex depend only on the x values.
        GetBitSize()
        DrawAxis()
        AllCall()
        If IsSelectArea Then DrawSelect()
        UpData()
    End Sub

    Private Sub ZoomX(ByRef x As Integer)
        ' Zooms about the fixed MinX. The pointer must be right of the plot's left edge so the
        ' distance is positive. Zoom_X puts MouseMin under the pointer, and MaxX follows from the
        ' width. Example: MouseMin 50 and the pointer 200 pixels in give Zoom_X 4; with Bit_Draw_w
        ' 800, MaxX = MinX + 200.
        If x > Bit_Draw_x Then
            ' The old zoom, range and tick values are saved so a failing redraw can be undone.
            Dim OldZoom_X As Double = Zoom_X
            Dim OldMaxX As Double = MaxX
            Dim OldX_Start As Double = X_Start
            Dim OldX_Step As Double = X_Step
            Zoom_X = (x - Bit_Draw_x) / MouseMin
            MaxX = MinX + Bit_Draw_w / Zoom_X
            GetStep(MaxX, MinX, X_Start, X_Step)
            GetBitSize()
            ' Same visible-range search and widening as MoveX, but DrawAxis runs after the Try for
            ' every draw type.
            Try
                Select Case DrawType
                    Case 0
                        If X_IsSame Then
                            Dim D_Line As ClassLine
                            Dim D_HalfNum As Integer
                            If TimeAddLong Then
                                D_HalfNum = TimeAddIndex - 1
                            Else
                                D_HalfNum = Lines(0).x.Length - 1
                            End If
                            If X_Is_Incremental Then
                                FindIndex(Lines(0).x, MaxX, MinX, Lines(0).StartIndex, Lines(0).EndIndex)
                            Else
                                FindIndexNoAdd(Lines(0).x, MaxX, MinX, Lines(0).StartIndex, Lines(0).EndIndex)
                            End If
                            If Lines(0).StartIndex > 0 Then Lines(0).StartIndex -= 1
                            If Lines(0).EndIndex < D_HalfNum Then Lines(0).EndIndex += 1  '超出边界一格补点
                            For Each D_Line In Lines
                                D_Line.StartIndex = Lines(0).StartIndex
                                D_Line.EndIndex = Lines(0).EndIndex
                            Next
                            DrawLine_Same()
                        Else
                            For Each D_Line In Lines
                                If D_Line.X_Is_Incremental Then
                                    FindIndex(D_Line.x, MaxX, MinX, D_Line.StartIndex, D_Line.EndIndex)
                                Else
                                    FindIndexNoAdd(D_Line.x, MaxX, MinX, D_Line.StartIndex, D_Line.EndIndex)
                                End If
                                If D_Line.StartIndex > 0 Then D_Line.StartIndex -= 1
                                If D_Line.EndIndex < D_Line.x.Length - 1 Then D_Line.EndIndex += 1
                            Next
                            DrawLine()
                        End If
                    Case 1
                        DrawMulLines(False)
                    Case 2
                        DrawMulLines(True)
                End Select
            Catch ex As Exception
                ' On any exception the saved values are restored and AllCall redraws with them.
                Zoom_X = OldZoom_X
                MaxX = OldMaxX
                X_Start = OldX_Start
                X_Step = OldX_Step
                AllCall()
            End Try

            DrawAxis()
            If IsSelectArea Then
                ' SelectIJ runs again because the X range changed.
                SelectIJ()
                DrawSelect()
            End If
            UpData()
        End If
    End Sub

    Private Sub ZoomY(ByRef y As Integer, ByRef MaxY As Double, ByRef MinY As Double, ByRef Zoom As Double, ByRef Y_Start As Double, ByRef Y_Step As Double)
        ' Zooms one Y axis about the fixed MinY, measured up from the plot bottom; the pointer
        ' must be above it. Example: MouseMin 20 and the pointer 100 pixels above give Zoom 5.
        If y < Bit_Draw_h + Bit_Draw_y Then
            Dim OldZoom_Y As Double = Zoom
            Dim OldMaxY As Double = MaxY
            Dim OldY_Start As Double = Y_Start
            Dim OldY_Step As Double = Y_Step

            Zoom = (Bit_Draw_h + Bit_Draw_y - y) / MouseMin
            MaxY = MinY + Bit_Draw_h / Zoom
            GetStep(MaxY, MinY, Y_Start, Y_Step)
            GetBitSize()
            Try
                AllCall()
            Catch ex As Exception
                ' After restoring, GetBitSize runs again before AllCall redraws with the old
                ' values.
                Zoom = OldZoom_Y
                MaxY = OldMaxY
                Y_Start = OldY_Start
                Y_Step = OldY_Step
                GetBitSize()
                AllCall()
            End Try

            DrawAxis()
            If IsSelectArea Then DrawSelect()
            UpData()
        End If
    End Sub

#End Region

#Region "DrawSame模式下的TimeAdd"


    Public Sub TimeAddStart()
        ' Shared-x mode only: Lines(0).x holds x values and Lines(1) onward hold y values.
        ' TimeAddIndex becomes the next free slot, and each array grows to upper bound
        ' TimeAddLong. Example: 100 samples with TimeAddInteral 50 give TimeAddIndex 100 and
        ' 151-element arrays. A nonzero TimeAddLong makes the searches stop at TimeAddIndex - 1.
        If X_IsSame Then
            TimeAddIndex = Lines(0).x.Length
            TimeAddLong = TimeAddIndex + TimeAddInteral
            ReDim Preserve Lines(0).x(TimeAddLong)  '统一大小，避免绘制越界
            For i = 1 To Lines.Length - 1
                ReDim Preserve Lines(i).y(TimeAddLong)
            Next

        End If
    End Sub

    Public Sub AddDataAndDraw_Same(ByVal x As Double, ByRef y() As Double)
        Dim D_Line As ClassLine = Lines(0)
        ' When the write slot reaches TimeAddLong, all arrays grow by TimeAddInteral before
        ' writing. y(i - 1) feeds Lines(i), so y needs at least Lines.Length - 1 values.
        If Not TimeAddIndex < TimeAddLong Then
            TimeAddLong += TimeAddInteral
            ReDim Preserve D_Line.x(TimeAddLong)
            For i = 1 To Lines.Length - 1
                ReDim Preserve Lines(i).y(TimeAddLong)
            Next
        End If
        D_Line.x(TimeAddIndex) = x
        For i = 1 To Lines.Length - 1
            Lines(i).y(TimeAddIndex) = y(i - 1)
        Next

        ' While IsRun is True the sample is stored but TimeAddIndex does not advance, so the next
        ' call writes the same slot.
        If Not IsRun Then
            If IsAutoMoveInTime Then
                ' Once the new x passes MaxX, the window shifts right by a quarter of its width
                ' (0..100 becomes 25..125). X_Start steps up to the first tick in range, and the
                ' visible part is redrawn.
                If Lines(0).x(TimeAddIndex) > MaxX Then
                    Dim AddX As Double = (MaxX - MinX) / 4
                    MaxX += AddX : MinX += AddX
                    Do While X_Start < MinX
                        X_Start += X_Step
                    Loop
                    ' FindIndex sees only indices below TimeAddIndex, so the new sample enters
                    ' through the +1 widening on the next line.
                    FindIndex(Lines(0).x, MaxX, MinX, Lines(0).StartIndex, Lines(0).EndIndex)
                    If Lines(0).StartIndex > 0 Then Lines(0).StartIndex -= 1
                    If Lines(0).EndIndex < TimeAddIndex Then Lines(0).EndIndex += 1  '超出边界一格补点
                    For i = 1 To Lines.Length - 1
                        Lines(i).StartIndex = Lines(0).StartIndex
                        Lines(i).EndIndex = Lines(0).EndIndex
                    Next
                    DrawAxis()
                    DrawLine_Same()
                    If IsSelectArea Then DrawSelect()
                    UpData()
                Else
                    AddDataAndDraw_Same_Draw()
                End If
            Else
                AddDataAndDraw_Same_Draw()
            End If
            ' Advanced last, because the drawing and searches above treat TimeAddIndex as the
            ' newest sample.
            TimeAddIndex += 1
        End If
    End Sub

    Private Sub AddDataAndDraw_Same_Draw()
        ' Draws onto Bit_Line one segment per shown line, from sample TimeAddIndex - 1 to
        ' TimeAddIndex, so a previous sample must exist. Lines(0) is skipped because it holds only
        ' x.
        Dim g As Graphics = Graphics.FromImage(Bit_Line)
        g.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighQuality
        g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBilinear
        g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality
        ' X pixels are (value - MinX) * Zoom_X, and Y is flipped as Height - (value - min) * zoom
        ' so larger values sit higher. Example: Height 200, MinYLeft 0, Zoom_Y_Left 2 and value 30
        ' give y = 140.
        Dim x0 As Integer = CInt((Lines(0).x(TimeAddIndex - 1) - MinX) * Zoom_X)
        Dim x1 As Integer = CInt((Lines(0).x(TimeAddIndex) - MinX) * Zoom_X)
        For i = 1 To Lines.Length - 1
            If Lines(i).IsShowLine Then
                Dim y0%, y1%
                ' Each line is scaled by the Y axis it belongs to.
                If Lines(i).YAxisIsLeft Then
                    y0 = CInt(Bit_Line.Height - (Lines(i).y(TimeAddIndex - 1) - MinYLeft) * Zoom_Y_Left)
                    y1 = CInt(Bit_Line.Height - (Lines(i).y(TimeAddIndex) - MinYLeft) * Zoom_Y_Left)
                Else
                    y0 = CInt(Bit_Line.Height - (Lines(i).y(TimeAddIndex - 1) - MinYRight) * Zoom_Y_Right)
                    y1 = CInt(Bit_Line.Height - (Lines(i).y(TimeAddIndex) - MinYRight) * Zoom_Y_Right)
                End If
                g.DrawLine(Lines(i).Pen, x0, y0, x1, y1)
            End If
        Next
        g.Dispose()
        If IsSelectArea Then DrawSelect()
        UpData()
    End Sub

#End Region

End Class
