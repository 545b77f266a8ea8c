' Routes keyboard input for the editing form: the KeyDown handler passes the key code and the Ctrl
' state to KeyDownFun, which branches first on the key and then on the current DrawType value.
' Escape and Ctrl+Z act on each tool's point state (Select_P, LinePoint, Line_x, Select_x1/x2),
' where -1 in an X coordinate marks an unset point. When DrawType is 0, the arrow keys nudge the
' selection rectangle and repaint it over a copy of bit0. Otherwise the arrow keys and the numpad
' keys move the mouse cursor by one screen pixel. The rectangle menu handler resets that selection
' state before switching DrawType to 2.
Partial Public Class FormPS
    Inherits System.Windows.Forms.Form

    'CloseDrawType:0空闲 1曲线工具 2矩形工具 3折线工具 4铅笔工具 5画刷工具 6荧光笔工具 7拾色工具 8几何工具 9图章工具 10油漆桶工具 11魔术棒工具
    'CloseDrawType:12历史笔画 13蛇形线 14尺子 15区域 16取色器 17平面镜 18渐变工具 19象素笔 20网线笔 21形体笔 22旋涡笔 23虚线矩形 24虚线椭圆 25魔法棒 26选择工具

#Region "绘图函数"
    '===================================绘图方法=====================================
    '工具事件:按下键盘事件
    Private Sub FormPS_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        KeyDownFun(e.KeyValue, e.Control)
        ' Shift is only recorded while no tool is active; with a tool active, Shift_Key keeps
        ' whatever value it last had.
        If DrawType = 0 Then Shift_Key = e.Shift
    End Sub


    'CloseDrawType 各种状态控制参数(构成取消、重做机制)



    '键盘快捷键调用
    Private Sub KeyDownFun(ByVal keyValue As Integer, ByVal isControl As Boolean)
        ' Exit Sub stops F1/F3 from also reaching the second Select below, so the frame change
        ' runs once. When a tool is active this block is skipped and the later F1/F3 cases handle
        ' the keys instead, so frame switching works in every state.
        If DrawType = 0 Then '动画的换帧快捷键（上/下一帧）
            Select Case keyValue
                Case Keys.F1 : 上一帧ToolStripMenuItem_Click(Nothing, Nothing) : Exit Sub
                Case Keys.F3 : 下一帧ToolStripMenuItem_Click(Nothing, Nothing) : Exit Sub
                Case Else
            End Select
        End If
        '工具的快捷键
        Select Case keyValue
            Case Keys.Escape '执行ESC（退出工具或选择中）
                Select Case DrawType
                    '选区工具
                    Case 3 '折线
                        ' A Select_P with fewer than four entries is discarded: it is shrunk to
                        ' one element whose X of -1 marks an empty point list. Otherwise the
                        ' trailing entry is dropped (five entries become indices 0 to 3) and
                        ' NewDraw is called with the shortened list.
                        If Select_P.Length < 4 Then
                            ReDim Select_P(0)
                            Select_P(0).X = -1
                        Else
                            ReDim Preserve Select_P(Select_P.Length - 2)
                            NewDraw()
                        End If
                        ' Only this case resets DrawType here; the cases below leave it to the
                        ' menu handler they call.
                        DrawType = 0 '退出工具状态
                    ' DrawType 4, 5 and 6 ignore Escape.
                    Case 4, 5, 6
                    ' From here Escape is passed to a menu click handler with Nothing for sender
                    ' and e, so those handlers get no event data from this path.
                    Case 7 ' 隧道铅笔
                        开启ToolStripMenuItem1_Click(Nothing, Nothing)
                    Case 8 ' 透明方形画刷
                        显示坐标ToolStripMenuItem_Click(Nothing, Nothing)
                    Case 9 ' 毛笔
                        开启ToolStripMenuItem2_Click(Nothing, Nothing)
                    Case 10 ' 圆圈画刷
                        开启ToolStripMenuItem3_Click(Nothing, Nothing)
                    Case 11 '荧光笔工具
                        开启ToolStripMenuItem4_Click(Nothing, Nothing)
                    Case 12 '直线工具
                        开启ToolStripMenuItem5_Click(Nothing, Nothing)
                    Case 13 '蛇形线
                        开启ToolStripMenuItem6_Click(Nothing, Nothing)
                    Case 14
                        开启ToolStripMenuItem7_Click(Nothing, Nothing)
                    Case 15 '尺子
                        开启ToolStripMenuItem10_Click(Nothing, Nothing)
                    Case 16 '区域
                        开启ToolStripMenuItem5_Click(Nothing, Nothing)
                    Case 17
                        开启ToolStripMenuItem11_Click(Nothing, Nothing)
                    Case 18 '渐变
                        开启ToolStripMenuItem12_Click(Nothing, Nothing)
                    Case 19 '象素笔
                        开启ToolStripMenuItem13_Click(Nothing, Nothing)
                    Case 20 '曲线画刷
                        开启ToolStripMenuItem8_Click(Nothing, Nothing)
                    Case 21 '笔刷
                        开启ToolStripMenuItem9_Click(Nothing, Nothing)
                End Select
            Case Keys.Z '撤销（Ctrl + Z）
                ' Ctrl+Z undoes one step of the shape in progress; without Ctrl, Z does nothing
                ' here. DrawType values 4, 5, 6, 8 and 22 to 25 have no undo step.
                If isControl Then
                    Select Case DrawType
                        Case 4 ' 铅笔
                        Case 5 '画刷
                        Case 6 '荧光笔
                        Case 8 ' 圆圈画刷
                        Case 22 '旋涡笔
                        Case 23 '虚线矩形
                        Case 24 '虚线椭圆
                        Case 25   'OPEX平面镜效果

                        Case 2, 26 ' 矩形
                            ' Only the state where the first corner is set but the second is still
                            ' -1 is undone, by clearing the first corner; a finished rectangle is
                            ' left unchanged.
                            If Select_x2 = -1 And Select_x1 <> -1 Then
                                Select_x1 = -1
                            End If
                        Case 3 ' 折线
                            ' At least one element is kept, so Select_P(0) stays addressable, as
                            ' the rectangle menu handler needs when it writes Select_P(0).X.
                            If Select_P.Length > 1 Then
                                ReDim Preserve Select_P(Select_P.Length - 2)
                            End If
                        Case 7 ' 隧道铅笔
                            If LinePoint.Length > 1 Then
                                ReDim Preserve LinePoint(LinePoint.Length - 2)
                            End If
                        Case 9 ' 毛笔
                            If LinePoint.Length > 1 Then
                                ReDim Preserve LinePoint(LinePoint.Length - 2)
                            End If
                        Case 10 ' 圆圈画刷
                            ' A Line_x of -1 marks that no start point is held, so clearing it
                            ' discards the pending start point.
                            If Line_x <> -1 Then
                                Line_x = -1
                            End If
                        Case 11 '荧光笔工具
                            Line_x = -1
                        Case 12 '直线工具
                            Line_x = -1
                        Case 13 '蛇形线
                            Line_x = -1
                        Case 14  '尺子
                            Line_x = -1
                        Case 15 '曲线
                            ' These assignments need LinePoint to hold at least three elements;
                            ' setting all three X values to -1 clears the points together rather
                            ' than one at a time.
                            LinePoint(0).X = -1
                            LinePoint(1).X = -1
                            LinePoint(2).X = -1
                        Case 16 '区域
                            If LinePoint.Length > 1 Then
                                ReDim Preserve LinePoint(LinePoint.Length - 2)
                            End If
                        Case 17 '平面镜
                            Line_x = -1
                        Case 18 '渐变
                            Line_x = -1
                        Case 19 '象素笔
                            Line_x = -1
                        Case 20 '网线笔
                            Line_x = -1
                        Case 21 '形体笔工具
                            LinePoint(0).X = -1
                            LinePoint(1).X = -1
                            LinePoint(2).X = -1
                    End Select
                End If
            Case Keys.Left '←：向左移动一像素
                If DrawType = 0 Then ' 动画播放
                    ' Moving left stops when there is no finished rectangle (Select_x2 = -1) or
                    ' when either x edge is already 0, which keeps the corners from going
                    ' negative; Exit Select then skips the repaint.
                    If Select_x2 = -1 OrElse Select_x1 = 0 Or Select_x2 = 0 Then Exit Select
                    Select_x1 -= 1
                    Select_x2 -= 1
                    ' The outline is drawn on a fresh copy of bit0, so the previous outline is not
                    ' left behind.
                    Dim bit As New Bitmap(bit0)
                    Dim g As Graphics = Graphics.FromImage(bit)
                    SetHQForGraph(g)
                    ' Min and Abs normalise the corners: with Select_x1 = 9 and Select_x2 = 3 the
                    ' rectangle starts at x 3 with width 6.
                    g.DrawRectangle(SelectLine, Math.Min(Select_x1, Select_x2), Math.Min(Select_y1, Select_y2), Math.Abs(Select_x2 - Select_x1), Math.Abs(Select_y2 - Select_y1))
                    g.Dispose()
                    ' The displayed image is disposed only when this code created it. An image
                    ' taken from a layer is left alone, and the flag is then cleared because the
                    ' new bitmap was made here.
                    If Image_Is_From_Layer = False Then PictureBox_PS.Image.Dispose()
                    PictureBox_PS.Image = bit
                    Image_Is_From_Layer = False
                Else ' 工具
                    ' With a tool active, the arrow moves the mouse pointer by one screen pixel
                    ' instead of moving the selection.
                    Cursor.Position = New Point(Cursor.Position.X - 1, Cursor.Position.Y)
                End If

            Case Keys.Up '↑：向上移动一像素
                If DrawType = 0 Then ' 动画播放
                    ' Same guard as Left, applied to the y edges.
                    If Select_x2 = -1 OrElse Select_y1 = 0 Or Select_y2 = 0 Then Exit Select
                    Select_y1 -= 1
                    Select_y2 -= 1
                    Dim bit As New Bitmap(bit0)
                    Dim g As Graphics = Graphics.FromImage(bit)
                    SetHQForGraph(g)
                    g.DrawRectangle(SelectLine, Math.Min(Select_x1, Select_x2), Math.Min(Select_y1, Select_y2), Math.Abs(Select_x2 - Select_x1), Math.Abs(Select_y2 - Select_y1))
                    g.Dispose()
                    If Image_Is_From_Layer = False Then PictureBox_PS.Image.Dispose()
                    PictureBox_PS.Image = bit
                    Image_Is_From_Layer = False
                Else ' 工具
                    Cursor.Position = New Point(Cursor.Position.X, Cursor.Position.Y - 1)
                End If

            Case Keys.Right '→：向右移动一像素
                If DrawType = 0 Then ' 动画播放
                    ' Only the existence of a finished rectangle is checked before moving right.
                    If Select_x2 = -1 Then Exit Select
                    Select_x1 += 1
                    Select_x2 += 1
                    Dim bit As New Bitmap(bit0)
                    Dim g As Graphics = Graphics.FromImage(bit)
                    SetHQForGraph(g)
                    g.DrawRectangle(SelectLine, Math.Min(Select_x1, Select_x2), Math.Min(Select_y1, Select_y2), Math.Abs(Select_x2 - Select_x1), Math.Abs(Select_y2 - Select_y1))
                    g.Dispose()
                    If Image_Is_From_Layer = False Then PictureBox_PS.Image.Dispose()
                    PictureBox_PS.Image = bit
                    Image_Is_From_Layer = False
                Else ' 工具
                    Cursor.Position = New Point(Cursor.Position.X + 1, Cursor.Position.Y)
                End If

            Case Keys.Down '↓：向下移动一像素
                If DrawType = 0 Then ' 动画播放
                    ' As with Right, only the existence of a finished rectangle is checked.
                    If Select_x2 = -1 Then Exit Select
                    Select_y1 += 1
                    Select_y2 += 1
                    Dim bit As New Bitmap(bit0)
                    Dim g As Graphics = Graphics.FromImage(bit)
                    SetHQForGraph(g)
                    g.DrawRectangle(SelectLine, Math.Min(Select_x1, Select_x2), Math.Min(Select_y1, Select_y2), Math.Abs(Select_x2 - Select_x1), Math.Abs(Select_y2 - Select_y1))
                    g.Dispose()
                    If Image_Is_From_Layer = False Then PictureBox_PS.Image.Dispose()
                    PictureBox_PS.Image = bit
                    Image_Is_From_Layer = False
                Else ' 工具
                    Cursor.Position = New Point(Cursor.Position.X, Cursor.Position.Y + 1)
                End If

            ' Reached only while a tool is active, since with DrawType 0 the F1/F3 keys exit
            ' earlier.
            Case Keys.F1 : 上一帧ToolStripMenuItem_Click(Nothing, Nothing)
            Case Keys.F3 : 下一帧ToolStripMenuItem_Click(Nothing, Nothing)

                ' 移动画面
            Case Keys.NumPad8
                ' Numpad 8, 2, 4 and 6 move the cursor one pixel in any state; 3, 5 and 7 are
                ' listed but do nothing.
                Cursor.Position = New Point(Cursor.Position.X, Cursor.Position.Y - 1)
            Case Keys.NumPad2
                Cursor.Position = New Point(Cursor.Position.X, Cursor.Position.Y + 1)
            Case Keys.NumPad4
                Cursor.Position = New Point(Cursor.Position.X - 1, Cursor.Position.Y)
            Case Keys.NumPad6
                Cursor.Position = New Point(Cursor.Position.X + 1, Cursor.Position.Y)
            Case Keys.NumPad3, Keys.NumPad5, Keys.NumPad7
        End Select
    End Sub
    Private Sub 矩形ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 矩形ToolStripMenuItem.Click
        ' Nothing happens without a selected layer (SelectLayerIndex of -1).
        If SelectLayerIndex <> -1 Then
            ' CloseDrawType runs first, so the previous tool is wound down before the selection
            ' sentinels are reset to -1 for a new rectangle.
            CloseDrawType()
            Select_P(0).X = -1
            Select_x1 = -1
            Select_x2 = -1
            DrawType = 2
            '记录工具启用时间，用于防止快捷键过于频繁导致多次执行
            TimeLong = Environment.TickCount
        End If
    End Sub
#End Region
End Class
