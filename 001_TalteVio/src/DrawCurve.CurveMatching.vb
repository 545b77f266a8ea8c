' Rewrites a plotted curve's y values inside a chosen x selection, and builds the per-curve
' context menu that starts those rewrites. AddCurveToMenuStrip stores the curve index in the top
' item's ToolTipText, the selection index in the first child of 选区, and the noise percentage in
' 噪点. The handlers here recover these values by walking OwnerItem links, so the menu nesting must
' stay as built. MatchPath(t) reads the clicked item's text and dispatches to a path,
' straight-line, smoothing, noise, convex or concave rewrite. MatchCall_Call copies another curve
' onto the target by linear interpolation. The rewrites change the target ClassLine's y array in
' place, and both entry points then redraw when the curve they check is shown.
Partial Public Class DrawCurve
    Inherits System.Windows.Forms.UserControl

    '绘图

    Private Sub MatchCall_Call(t As ToolStripMenuItem, e As EventArgs)
        ' t.ToolTipText holds the index of the source curve whose shape is copied. With t placed
        ' under 匹配, three OwnerItem steps up reach the curve's top item, whose ToolTipText is the
        ' target index.
        Dim l As ClassLine = Lines(CInt(t.ToolTipText))
        Dim l2 As ClassLine = Lines(CInt(t.OwnerItem.OwnerItem.OwnerItem.ToolTipText))
        ' Two steps up is 选区, whose first child 索引 keeps the selection index in its ToolTipText.
        Dim Index As Integer = CInt(CType(t.OwnerItem.OwnerItem, ToolStripMenuItem).DropDownItems.Item(0).ToolTipText)
        ' The stored index is checked against SelectArea's length before use; on failure the user
        ' must set it again.
        If SelectArea.Length <= Index Then
            MessageBox.Show("当前选区索引无效,请重新设置后再进行此操作")
            Exit Sub
        End If
        Dim Max As Double
        Dim Min As Double
        ' A and B may be stored in either order. Sorting them into Min and Max lets every range
        ' test below read Min <= x <= Max.
        If SelectArea(Index).A > SelectArea(Index).B Then
            Max = SelectArea(Index).A
            Min = SelectArea(Index).B
        Else
            Min = SelectArea(Index).A
            Max = SelectArea(Index).B
        End If
        Dim j, NxLength, NyLength As Integer
        Dim NewY As Double
        ' Empty or single-element x arrays mean both curves use Lines(0).x, so y is copied index
        ' for index.
        If l.x.Length <= 1 And l2.x.Length <= 1 Then
            Dim l1 As ClassLine = Lines(0)
            ' While TimeAddLong is nonzero, only the first TimeAddIndex points count, so the loop
            ' stops at TimeAddIndex - 1. Index is reused as the loop counter because the selection
            ' index is no longer needed.
            If TimeAddLong = 0 Then NxLength = l1.x.Length - 1 Else NxLength = TimeAddIndex - 1
            For Index = 0 To NxLength
                If l1.x(Index) >= Min And l1.x(Index) <= Max Then l2.y(Index) = l.y(Index)
            Next
        Else
            ' Here each curve has its own x array, and target points are resampled from the
            ' source's (x, y) pairs. A one-point source has no segment to interpolate, so nothing
            ' changes.
            NxLength = l2.x.Length - 1
            NyLength = l.x.Length - 1
            If NyLength = 0 Then Exit Sub
            ' With increasing x, a target point is filled only when it lies within the source's x
            ' span. The search finds the first j whose x(j) >= target x, so the segment used is
            ' j-1..j.
            If l.X_Is_Incremental Then
                For Index = 0 To NxLength
                    If l2.x(Index) >= Min And l2.x(Index) <= Max Then
                        If l2.x(Index) >= l.x(0) And l2.x(Index) <= l.x(NyLength) Then
                            For j = 1 To NyLength
                                If l2.x(Index) <= l.x(j) Then Exit For
                            Next
                            ' This is linear interpolation anchored at the right end. Example:
                            ' source x = {0, 2, 4}, y = {10, 20, 40} and target x = 3 give j = 2,
                            ' slope (40 - 20) / 2 = 10, and y = 10 * (3 - 4) + 40 = 30. A
                            ' zero-width segment takes y(j) instead of dividing by zero.
                            NewY = l.x(j) - l.x(j - 1)
                            If NewY = 0 Then
                                l2.y(Index) = l.y(j)
                            Else
                                NewY = (l.y(j) - l.y(j - 1)) / NewY
                                l2.y(Index) = NewY * (l2.x(Index) - l.x(j)) + l.y(j)
                            End If
                        End If
                    End If
                Next
            Else
                ' Without increasing x, segments are tried in order, and the first whose endpoints
                ' bracket the target x in either direction supplies the value. A target x
                ' bracketed by no segment keeps its old y.
                For Index = 0 To NxLength
                    If l2.x(Index) >= Min And l2.x(Index) <= Max Then
                        For j = 1 To NyLength
                            If l.x(j) > l.x(j - 1) Then
                                If Not (l2.x(Index) >= l.x(j - 1) And l2.x(Index) <= l.x(j)) Then Continue For
                            ElseIf Not (l2.x(Index) <= l.x(j - 1) And l2.x(Index) >= l.x(j)) Then
                                Continue For
                            End If
                            NewY = l.x(j) - l.x(j - 1)
                            If NewY = 0 Then
                                l2.y(Index) = l.y(j)
                            Else
                                NewY = (l.y(j) - l.y(j - 1)) / NewY
                                l2.y(Index) = NewY * (l2.x(Index) - l.x(j)) + l.y(j)
                            End If
                            Exit For
                        Next
                    End If
                Next
            End If
        End If

        ' The redraw runs AllCall, then DrawSelect while a selection is displayed, then UpData.
        If l.IsShowDataPoint Or l.IsShowLine Then
            AllCall()
            If IsSelectArea Then DrawSelect()
            UpData()
        End If
    End Sub

    ''' <summary>
    ''' Builds the submenu for Lines(Index) under 曲线. The handlers attached here receive no curve
    ''' index and recover it from this top item's ToolTipText through OwnerItem, so every item must
    ''' keep its nesting depth.
    ''' </summary>
    Public Sub AddCurveToMenuStrip(Index As Integer)
        '创建一级菜单
        Dim MenuStrip As ToolStripMenuItem = CType(曲线ToolStripMenuItem.DropDownItems.Add(Lines(Index).Name), ToolStripMenuItem)
        MenuStrip.ToolTipText = Index.ToString
        Dim MenuStrip2 As ToolStripMenuItem = CType(MenuStrip.DropDownItems.Add("隐藏"), ToolStripMenuItem)
        AddHandler MenuStrip2.Click, AddressOf Hide_Click
        MenuStrip2 = CType(MenuStrip.DropDownItems.Add("名称"), ToolStripMenuItem)
        '创建二级菜单
        AddHandler MenuStrip2.Click, AddressOf Name_Click
        MenuStrip2 = CType(MenuStrip.DropDownItems.Add("颜色"), ToolStripMenuItem)
        MenuStrip2.ToolTipText = "设置曲线颜色"
        AddHandler MenuStrip2.Click, AddressOf Color_Click
        MenuStrip2 = CType(MenuStrip.DropDownItems.Add("线宽"), ToolStripMenuItem)
        MenuStrip2.ToolTipText = "设置曲线线宽"
        AddHandler MenuStrip2.Click, AddressOf LineWidth_Click
        MenuStrip2 = CType(MenuStrip.DropDownItems.Add("导出"), ToolStripMenuItem)
        MenuStrip2.ToolTipText = "将当前曲线数据导出到文本文档"
        AddHandler MenuStrip2.Click, AddressOf ExportLine_Click
        MenuStrip2 = CType(MenuStrip.DropDownItems.Add("风格"), ToolStripMenuItem)
        Dim MenuStrip3 As ToolStripMenuItem = CType(MenuStrip2.DropDownItems.Add("线段"), ToolStripMenuItem)
        MenuStrip3.Enabled = False
        AddHandler MenuStrip3.Click, AddressOf style_Click
        MenuStrip3 = CType(MenuStrip2.DropDownItems.Add("曲线"), ToolStripMenuItem)
        AddHandler MenuStrip3.Click, AddressOf style_Click

        ' MenuStrip is reused as a cursor: it steps down into 线型 here and later climbs back
        ' through OwnerItem, so each later group attaches to the right parent. Reordering these
        ' assignments moves whole submenus.
        MenuStrip = CType(MenuStrip.DropDownItems.Add("线型"), ToolStripMenuItem)
        MenuStrip2 = CType(MenuStrip.DropDownItems.Add("无."), ToolStripMenuItem)
        AddHandler MenuStrip2.Click, AddressOf Line00_Click
        MenuStrip2 = CType(MenuStrip.DropDownItems.Add("实线"), ToolStripMenuItem)
        AddHandler MenuStrip2.Click, AddressOf Line0_Click
        MenuStrip2 = CType(MenuStrip.DropDownItems.Add("点线"), ToolStripMenuItem)
        AddHandler MenuStrip2.Click, AddressOf Line1_Click
        MenuStrip2 = CType(MenuStrip.DropDownItems.Add("短线段"), ToolStripMenuItem)
        AddHandler MenuStrip2.Click, AddressOf Line2_Click
        MenuStrip2 = CType(MenuStrip.DropDownItems.Add("长线段"), ToolStripMenuItem)
        AddHandler MenuStrip2.Click, AddressOf Line3_Click
        MenuStrip2 = CType(MenuStrip.DropDownItems.Add("线段点"), ToolStripMenuItem)
        AddHandler MenuStrip2.Click, AddressOf Line4_Click
        ' This climbs back to the curve's top item before 据点 is added.
        MenuStrip = CType(MenuStrip.OwnerItem, ToolStripMenuItem)
        MenuStrip = CType(MenuStrip.DropDownItems.Add("据点"), ToolStripMenuItem)
        MenuStrip2 = CType(MenuStrip.DropDownItems.Add("显示"), ToolStripMenuItem)
        AddHandler MenuStrip2.Click, AddressOf DataPoint_IsShow_Click
        MenuStrip2 = CType(MenuStrip.DropDownItems.Add("尺寸"), ToolStripMenuItem)
        AddHandler MenuStrip2.Click, AddressOf DataPoint_Size_Click
        MenuStrip2 = CType(MenuStrip.DropDownItems.Add("颜色"), ToolStripMenuItem)
        AddHandler MenuStrip2.Click, AddressOf DataPoint_Color_Click
        MenuStrip2 = CType(MenuStrip.DropDownItems.Add("类型"), ToolStripMenuItem)
        MenuStrip3 = CType(MenuStrip2.DropDownItems.Add("填充"), ToolStripMenuItem)
        MenuStrip3.Enabled = False
        AddHandler MenuStrip3.Click, AddressOf DataPoint_Fill_Click
        MenuStrip3 = CType(MenuStrip2.DropDownItems.Add("线框"), ToolStripMenuItem)
        AddHandler MenuStrip3.Click, AddressOf DataPoint_NoFill_Click
        MenuStrip2 = CType(MenuStrip.DropDownItems.Add("形状"), ToolStripMenuItem)
        AddHandler MenuStrip2.Click, AddressOf DataPoint_IsShow_Click
        MenuStrip3 = CType(MenuStrip2.DropDownItems.Add("圆形"), ToolStripMenuItem)
        AddHandler MenuStrip3.Click, AddressOf DataPoint_Circle_Click
        MenuStrip3 = CType(MenuStrip2.DropDownItems.Add("菱形"), ToolStripMenuItem)
        AddHandler MenuStrip3.Click, AddressOf DataPoint_LingXing_Click
        MenuStrip3 = CType(MenuStrip2.DropDownItems.Add("正方形"), ToolStripMenuItem)
        MenuStrip3.Enabled = False
        AddHandler MenuStrip3.Click, AddressOf DataPoint_NoCircle_Click
        MenuStrip3 = CType(MenuStrip2.DropDownItems.Add("上三角"), ToolStripMenuItem)
        AddHandler MenuStrip3.Click, AddressOf DataPoint_XiaSanJiao_Click
        MenuStrip3 = CType(MenuStrip2.DropDownItems.Add("下三角"), ToolStripMenuItem)
        AddHandler MenuStrip3.Click, AddressOf DataPoint_ShangSanJiao_Click

        MenuStrip = CType(MenuStrip.OwnerItem, ToolStripMenuItem)
        ' 选区 holds the selection-based edits. Its first child 索引 must stay first, because
        ' MatchPath and MatchCall_Call read the selection index from DropDownItems.Item(0); the
        ' initial index is 1.
        MenuStrip = CType(MenuStrip.DropDownItems.Add("选区"), ToolStripMenuItem)
        MenuStrip2 = CType(MenuStrip.DropDownItems.Add("索引"), ToolStripMenuItem)
        MenuStrip2.ToolTipText = "1"
        AddHandler MenuStrip2.Click, AddressOf Index_Click
        MenuStrip2 = CType(MenuStrip.DropDownItems.Add("导出"), ToolStripMenuItem)
        AddHandler MenuStrip2.Click, AddressOf Export_Click
        MenuStrip.DropDownItems.Add("-")
        MenuStrip2 = CType(MenuStrip.DropDownItems.Add("测量"), ToolStripMenuItem)
        MenuStrip3 = CType(MenuStrip2.DropDownItems.Add("中位数"), ToolStripMenuItem)
        AddHandler MenuStrip3.Click, AddressOf Test_Click
        MenuStrip3 = CType(MenuStrip2.DropDownItems.Add("平均值"), ToolStripMenuItem)
        AddHandler MenuStrip3.Click, AddressOf Test_Click
        MenuStrip3 = CType(MenuStrip2.DropDownItems.Add("最大值"), ToolStripMenuItem)
        AddHandler MenuStrip3.Click, AddressOf Test_Click
        MenuStrip3 = CType(MenuStrip2.DropDownItems.Add("最小值"), ToolStripMenuItem)
        AddHandler MenuStrip3.Click, AddressOf Test_Click
        MenuStrip.DropDownItems.Add("-")
        MenuStrip2 = CType(MenuStrip.DropDownItems.Add("路径"), ToolStripMenuItem)
        AddHandler MenuStrip2.Click, AddressOf Match_Click
        MenuStrip2 = CType(MenuStrip.DropDownItems.Add("直线"), ToolStripMenuItem)
        AddHandler MenuStrip2.Click, AddressOf Match_Click
        MenuStrip2 = CType(MenuStrip.DropDownItems.Add("平滑"), ToolStripMenuItem)
        AddHandler MenuStrip2.Click, AddressOf Match_Click
        MenuStrip2 = CType(MenuStrip.DropDownItems.Add("上凸"), ToolStripMenuItem)
        AddHandler MenuStrip2.Click, AddressOf Match_Click
        MenuStrip2 = CType(MenuStrip.DropDownItems.Add("下凹"), ToolStripMenuItem)
        AddHandler MenuStrip2.Click, AddressOf Match_Click
        ' 噪点 is both clickable and a parent. Its ToolTipText, 1.5 by default, is the noise
        ' percentage read by the 噪点 case of MatchPath(t) and changed through its 比例 child.
        MenuStrip = CType(MenuStrip.DropDownItems.Add("噪点"), ToolStripMenuItem)
        MenuStrip.ToolTipText = "1.5"
        AddHandler MenuStrip.Click, AddressOf Match_Click
        MenuStrip2 = CType(MenuStrip.DropDownItems.Add("比例"), ToolStripMenuItem)
        AddHandler MenuStrip2.Click, AddressOf MatchNoise_k
        MenuStrip = CType(MenuStrip.OwnerItem, ToolStripMenuItem)
        ' 匹配 is added empty under 选区, so items placed under it sit at the depth that
        ' MatchCall_Call's OwnerItem chain expects.
        MenuStrip2 = CType(MenuStrip.DropDownItems.Add("匹配"), ToolStripMenuItem)
        MenuStrip = CType(MenuStrip.OwnerItem, ToolStripMenuItem)
        ' The label offers the axis opposite the curve's current one, and SetToRight_Click handles
        ' both labels.
        If Lines(Index).YAxisIsLeft Then
            MenuStrip2 = CType(MenuStrip.DropDownItems.Add("置右纵轴"), ToolStripMenuItem)
        Else
            MenuStrip2 = CType(MenuStrip.DropDownItems.Add("置左纵轴"), ToolStripMenuItem)
        End If
        AddHandler MenuStrip2.Click, AddressOf SetToRight_Click
    End Sub

    Private Sub MatchNoise_k(t As System.Windows.Forms.ToolStripMenuItem, e As System.EventArgs)
        ' t is 比例, so its owner is 噪点, which holds the percentage. FunCall gets the current value
        ' as its third argument, and only a parsed value above zero replaces it; unparsable or
        ' non-positive input leaves it unchanged.
        Dim EndToolStripMenuItem As ToolStripMenuItem = CType(t.OwnerItem, ToolStripMenuItem)
        Dim Value As Double
        If Double.TryParse(FunCall("相对显示区域y值最大最小值比例%", "比例", EndToolStripMenuItem.ToolTipText), Value) Then
            If Value > 0 Then EndToolStripMenuItem.ToolTipText = Value.ToString
        End If
    End Sub

    ''' <summary>
    ''' Writes y = a * x + b at indices 0 to n whose x lies in [Min, Max]. px supplies x and py
    ''' receives y, and both may be the same ClassLine.
    ''' </summary>
    Private Sub MatchLine(ByRef px As ClassLine, ByRef py As ClassLine, ByRef Max As Double, ByRef Min As Double, ByRef a As Double, ByRef b As Double, n As Integer)
        Dim Index As Integer
        For Index = 0 To n
            If px.x(Index) >= Min And px.x(Index) <= Max Then
                py.y(Index) = a * px.x(Index) + b
            End If
        Next
    End Sub
    ''' <summary>
    ''' Converts the on-screen PathPoint polyline into data coordinates using the target's y axis
    ''' scale, then linearly interpolates it at each in-range x of px. A one-point path has no
    ''' segment and changes nothing.
    ''' </summary>
    Private Sub MatchPath(ByRef px As ClassLine, ByRef py As ClassLine, ByRef Max As Double, ByRef Min As Double, n As Integer)
        Dim Index1, Index2, Nx, Ny As Integer
        Dim x(0), y(0) As Double
        If PathPoint.Length = 1 Then Exit Sub
        Nx = PathPoint.Length - 1
        ' Ny is the pixel row of the plot's bottom. Subtracting a point's Y from it flips screen
        ' rows, which grow downward, into upward data values.
        Ny = Bit_Line.Height + Bit_Draw_y
        Dim NewY, Min_Y, Zoom_Y As Double
        If py.YAxisIsLeft Then
            Min_Y = MinYLeft
            Zoom_Y = Zoom_Y_Left
        Else
            Min_Y = MinYRight
            Zoom_Y = Zoom_Y_Right
        End If
        ReDim x(Nx)
        ReDim y(Nx)
        For Index2 = 0 To Nx
            ' This inverts the plot mapping: (pixel X - Bit_Draw_x) / Zoom_X + MinX.
            x(Index2) = MinX + CDbl(PathPoint(Index2).X - Bit_Draw_x) / Zoom_X
            y(Index2) = Min_Y + CDbl(Ny - PathPoint(Index2).Y) / Zoom_Y
        Next
        For Index1 = 0 To n
            ' A point changes only when its x lies inside both the path's span and the selection.
            ' Because x(0) and x(Nx) serve as the bounds, a path drawn right to left matches no
            ' point.
            If px.x(Index1) >= x(0) And px.x(Index1) <= x(Nx) And px.x(Index1) >= Min And px.x(Index1) <= Max Then
                ' The search stops at Nx - 1; if it runs out, the counter ends at Nx, so the last
                ' segment is used. Example: path x = {0, 10}, y = {0, 5} never runs the body,
                ' leaves Index2 = 1, and x = 4 gives 0.5 * (4 - 10) + 5 = 2.
                For Index2 = 1 To Nx - 1
                    If px.x(Index1) <= x(Index2) Then Exit For
                Next
                NewY = x(Index2) - x(Index2 - 1)
                If NewY = 0 Then
                    py.y(Index1) = y(Index2)
                Else
                    NewY = (y(Index2) - y(Index2 - 1)) / NewY
                    py.y(Index1) = NewY * (px.x(Index1) - x(Index2)) + y(Index2)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Applies one pass of a [0.25, 0.5, 0.25] filter over indices 0 to n, with each endpoint
    ''' averaged with its single neighbour. tmp3, tmp1 and tmp2 hold the previous, current and next
    ''' original values, so already smoothed points do not feed later ones. Example: {0, 4, 8, 0}
    ''' becomes {2, 4, 5, 4}. Only in-range points are written, but out-of-range neighbours still
    ''' contribute.
    ''' </summary>
    Private Sub MatchSmooth(ByRef px As ClassLine, ByRef py As ClassLine, ByRef Max As Double, ByRef Min As Double, n As Integer)
        Dim tmp1, tmp2, tmp3 As Double
        tmp3 = py.y(0)
        If px.x(0) <= Max And px.x(0) >= Min AndAlso n <> 0 Then py.y(0) = (tmp3 + py.y(1)) * 0.5
        If n >= 2 Then
            tmp1 = tmp3
            tmp2 = py.y(1)
            Dim Index As Integer
            For Index = 2 To n
                tmp3 = tmp1
                tmp1 = tmp2
                tmp2 = py.y(Index)
                If px.x(Index - 1) <= Max And px.x(Index - 1) >= Min Then py.y(Index - 1) = (tmp3 + tmp2) * 0.25 + tmp1 * 0.5
            Next
            If px.x(n) <= Max And px.x(n) >= Min Then py.y(n) = (tmp1 + tmp2) * 0.5
        ElseIf n = 1 Then
            py.y(1) = py.y(0)
        End If
    End Sub
    ''' <summary>
    ''' Replaces the selected stretch with a quarter-wave arc that bulges above its chord. The first
    ''' and last in-range points give the end heights. If x runs downward the heights are swapped,
    ''' so TmpMin is the height at the smaller x and Index1 the height at the larger. Index1 and
    ''' Index2 are Doubles reused as flag, height and x.
    ''' </summary>
    Private Sub MatchUp(ByRef px As ClassLine, ByRef py As ClassLine, ByRef Max As Double, ByRef Min As Double, n As Integer)
        Dim Index As Integer
        Dim TmpMin, TmpMax, Index1, Index2, Zoom_X As Double
        ' Equal bounds would make Zoom_X divide by zero.
        If Max = Min Then Exit Sub
        Index1 = 0
        For Index = 0 To n
            If px.x(Index) >= Min And px.x(Index) <= Max Then
                TmpMin = py.y(Index)
                Index2 = px.x(Index)
                Index1 = 1
                Exit For
            End If
        Next
        If Index1 = 0 Then Exit Sub
        For Index = n To 0 Step -1
            If px.x(Index) >= Min And px.x(Index) <= Max Then
                Index1 = py.y(Index)
                TmpMax = px.x(Index)
                Exit For
            End If
        Next
        If Index2 > TmpMax Then
            Index2 = TmpMin
            TmpMin = Index1
            Index1 = Index2
        End If
        ' Zoom_X maps Min..Max onto angles 0..π/2. The arc is anchored at Min and Max, not at the
        ' x of the end points themselves.
        Zoom_X = Math.PI / 2 / (Max - Min)
        ' A falling stretch uses right + drop * cos θ, and a rising one uses left + rise * cos(θ -
        ' π/2), which is sin θ; both curves are concave. Example: Min 0, Max 10 and heights 2 and
        ' 6 give, at x = 5, θ = π/4 and y ≈ 2 + 4 * 0.707 = 4.83, above the chord's 4.
        If TmpMin > Index1 Then
            TmpMin = TmpMin - Index1
            For Index = 0 To n
                If px.x(Index) >= Min And px.x(Index) <= Max Then py.y(Index) = Index1 + TmpMin * Math.Cos((px.x(Index) - Min) * Zoom_X)
            Next
        Else
            Index1 = Index1 - TmpMin
            For Index = 0 To n
                If px.x(Index) >= Min And px.x(Index) <= Max Then py.y(Index) = TmpMin + Index1 * Math.Cos((px.x(Index) - Min) * Zoom_X - Math.PI / 2)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Uses the same end-point search and swap as MatchUp, but the arc sags below the chord.
    ''' </summary>
    Private Sub MatchDown(ByRef px As ClassLine, ByRef py As ClassLine, ByRef Max As Double, ByRef Min As Double, n As Integer)
        Dim Index As Integer
        Dim TmpMin, TmpMax, Index1, Index2, Zoom_X As Double
        If Max = Min Then Exit Sub
        Index1 = 0
        For Index = 0 To n
            If px.x(Index) >= Min And px.x(Index) <= Max Then
                TmpMin = py.y(Index)
                Index2 = px.x(Index)
                Index1 = 1
                Exit For
            End If
        Next
        If Index1 = 0 Then Exit Sub
        For Index = n To 0 Step -1
            If px.x(Index) >= Min And px.x(Index) <= Max Then
                Index1 = py.y(Index)
                TmpMax = px.x(Index)
                Exit For
            End If
        Next
        If Index2 > TmpMax Then
            Index2 = TmpMin
            TmpMin = Index1
            Index1 = Index2
        End If
        Zoom_X = Math.PI / 2 / (Max - Min)
        ' A falling stretch uses right + drop * (1 - sin θ), and a rising one uses left + rise *
        ' (1 - cos θ); both curves are convex. With Min 0, Max 10 and heights 2 and 6, x = 5 gives
        ' ≈ 2 + 4 * 0.293 = 3.17, below the chord's 4.
        If TmpMin > Index1 Then
            TmpMin = TmpMin - Index1
            For Index = 0 To n
                If px.x(Index) >= Min And px.x(Index) <= Max Then py.y(Index) = Index1 + TmpMin * (1 + Math.Cos((px.x(Index) - Min) * Zoom_X + Math.PI / 2))
            Next
        Else
            Index1 = Index1 - TmpMin
            For Index = 0 To n
                If px.x(Index) >= Min And px.x(Index) <= Max Then py.y(Index) = TmpMin + Index1 * (1 + Math.Cos((px.x(Index) - Min) * Zoom_X + Math.PI))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Adds uniform random offsets to in-range y values, sized as k percent of the displayed span
    ''' of the curve's y axis.
    ''' </summary>
    Private Sub MatchNoise(ByRef px As ClassLine, ByRef py As ClassLine, ByRef Max As Double, ByRef Min As Double, n As Integer, k As Double)
        Dim Index As Integer
        ' Seeding from TickCount means two calls within the same tick produce the same offsets.
        Dim Random_y As New Random(Environment.TickCount)
        Dim YK As Double
        If py.YAxisIsLeft Then
            YK = MaxYLeft - MinYLeft
        Else
            YK = MaxYRight - MinYRight
        End If
        ' Doubling YK and multiplying by NextDouble - 0.5 gives offsets in [-span * k / 100, span
        ' * k / 100). Example: span 200 and k 1.5 give YK = 3, then 6, so each offset falls in
        ' [-3, 3).
        YK = YK * k / 100
        YK += YK
        For Index = 0 To n
            If px.x(Index) >= Min And px.x(Index) <= Max Then
                py.y(Index) += YK * (Random_y.NextDouble - 0.5)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Entry point for the edits under 選区: t.OwnerItem is 选区, whose first child holds the selection
    ''' index, and one more step up is the curve's top item with the target index. t.Text then picks
    ''' the edit.
    ''' </summary>
    Private Sub MatchPath(ByRef t As System.Windows.Forms.ToolStripMenuItem)
        Dim Start_Index, End_Index As Integer
        Dim py As ClassLine = Lines(CInt(t.OwnerItem.OwnerItem.ToolTipText))
        Dim px As ClassLine
        Dim Index As Integer = CInt(CType(t.OwnerItem, ToolStripMenuItem).DropDownItems.Item(0).ToolTipText)
        If SelectArea.Length <= Index Then
            MessageBox.Show("当前选区索引无效,请重新设置后再进行此操作")
            Exit Sub
        End If
        Dim Max As Double
        Dim Min As Double
        If SelectArea(Index).A > SelectArea(Index).B Then
            Max = SelectArea(Index).A
            Min = SelectArea(Index).B
        Else
            Min = SelectArea(Index).A
            Max = SelectArea(Index).B
        End If
        ' A target whose x and y lengths match is sampled on its own x. Otherwise Lines(0).x
        ' serves as x, the same shared axis MatchCall_Call uses for short x arrays.
        If py.x.Length = py.y.Length Then
            px = py
        Else
            px = Lines(0)
        End If
        Dim k, b, Pre_y As Double
        Dim n As Integer
        ' n is the last valid index, limited by TimeAddIndex while TimeAddLong is nonzero.
        If TimeAddLong = 0 Then n = px.x.Length - 1 Else n = TimeAddIndex - 1
        Select Case t.Text
            Case "路径"
                MatchPath(px, py, Max, Min, n)
            Case "直线"
                ' The line passes through the points at Start_Index and End_Index set by
                ' FindIndexNoAdd, and equal indices give no line. Example: (0, 1) and (2, 5) give
                ' k = 2 and b = 5 - 2 * 2 = 1.
                FindIndexNoAdd(px.x, Max, Min, Start_Index, End_Index)
                If End_Index = Start_Index Then Exit Sub
                k = (py.y(End_Index) - py.y(Start_Index)) / (px.x(End_Index) - px.x(Start_Index))
                b = py.y(End_Index) - k * px.x(End_Index)
                MatchLine(px, py, Max, Min, k, b, n)
            Case "平滑"
                MatchSmooth(px, py, Max, Min, n)
            Case "噪点"
                ' Here t is 噪点, so its ToolTipText is the percentage kept by MatchNoise_k.
                Pre_y = CDbl(t.ToolTipText)
                MatchNoise(px, py, Max, Min, n, Pre_y)
            Case "上凸"
                MatchUp(px, py, Max, Min, n)
            Case "下凹"
                MatchDown(px, py, Max, Min, n)
            Case "曲线"

        End Select
        ' Redraws in the same order as MatchCall_Call, but only when the target py is shown.
        If py.IsShowLine Or py.IsShowDataPoint Then
            AllCall()
            If IsSelectArea Then DrawSelect()
            UpData()
        End If
    End Sub

End Class
