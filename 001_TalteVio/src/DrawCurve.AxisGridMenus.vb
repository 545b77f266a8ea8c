' Context-menu handlers and helpers for the curve control: they change the grid pen, axis
' visibility, titles, x time format, axis start and step values, selection areas and the value
' display, and they export curve data to a text file. Almost every handler first changes shared
' fields and then redraws through some ordered run of GetBitSize, DrawAxis, AllCall and
' DrawSelect, ending with UpData. Menu groups act as radio sets through GridCall2, which greys out
' the chosen item. The IsRun flag is shared by resizing and keyboard moves so that one redraw does
' not start while another is running.
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Text
Partial Public Class DrawCurve
    Inherits UserControl
#Region "设置网格线"
    ''' <summary>
    ''' Maps style codes 0 to 4 to a dash style. Any other code leaves the pen unchanged. Custom
    ''' DashPattern lengths are multiples of the pen width, so with a width of 2 the pattern {5, 5}
    ''' draws 10-pixel dashes.
    ''' </summary>
    Private Sub LineType(ByRef p As Pen, ByRef Type As Byte)
        Select Case Type
            Case 0
                p.DashStyle = DashStyle.Solid
            Case 1
                p.DashStyle = DashStyle.Custom
                p.DashPattern = New Single() {1, 2}
            Case 2
                p.DashStyle = DashStyle.Custom
                p.DashPattern = New Single() {1, 2, 1}
            Case 3
                p.DashStyle = DashStyle.Custom
                p.DashPattern = New Single() {5, 5}
            Case 4
                p.DashStyle = DashStyle.Custom
                p.DashPattern = New Single() {5, 5, 1, 5}
        End Select
    End Sub
    ''' <summary>
    ''' Redraws only while the grid is visible. When the grid is hidden, pen changes are still
    ''' stored and take effect the next time the grid is drawn.
    ''' </summary>
    Private Sub GridCall()
        If IsShowGrid Then
            AllCall()
            If IsSelectArea Then
                DrawSelect()
            End If
            UpData()
        End If
    End Sub
    ''' <summary>
    ''' Radio-style selection: every item under Father is re-enabled, and then f is disabled, so the
    ''' current choice shows greyed out and cannot be picked again.
    ''' </summary>
    Private Sub GridCall2(ByRef f As ToolStripMenuItem, ByRef Father As ToolStripMenuItem)
        For Each item As ToolStripMenuItem In Father.DropDownItems
            item.Enabled = True
        Next
        f.Enabled = False
    End Sub
    Private Sub 颜色ToolStripMenuItem4_Click(sender As Object, e As EventArgs) Handles 颜色ToolStripMenuItem4.Click
        ' The dialog opens on the current grid colour. Cancelling leaves the pen untouched and
        ' skips the redraw.
        Dim d As New ColorDialog
        d.Color = GridPen.Color
        If d.ShowDialog() = DialogResult.OK Then
            GridPen.Color = d.Color
            GridCall()
        End If
    End Sub
    Private Sub 线宽ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 线宽ToolStripMenuItem.Click
        Dim s As String = FunCall.Invoke("输入线宽[1,40]", "线宽", GridPen.Width.ToString) : Dim v As Integer
        ' Input that is not an integer, such as "2.5" or an empty string, fails TryParse and
        ' leaves the width unchanged.
        If Integer.TryParse(s, v) Then
            GridPen.Width = CSng(v)
            GridCall()
        End If
    End Sub
    ''' <summary>
    ''' The five line-style handlers differ only in the code they pass to LineType. Each one also
    ''' updates the radio state under 线型ToolStripMenuItem before redrawing.
    ''' </summary>
    Private Sub 直线ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 直线ToolStripMenuItem.Click
        LineType(GridPen, 0)
        GridCall2(CType(sender, ToolStripMenuItem), 线型ToolStripMenuItem)
        GridCall()
    End Sub
    Private Sub 点线ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 点线ToolStripMenuItem.Click
        LineType(GridPen, 1)
        GridCall2(CType(sender, ToolStripMenuItem), 线型ToolStripMenuItem)
        GridCall()
    End Sub
    Private Sub ToolStripMenuItem4_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem4.Click
        LineType(GridPen, 2)
        GridCall2(CType(sender, ToolStripMenuItem), 线型ToolStripMenuItem)
        GridCall()
    End Sub
    Private Sub 段线ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 段线ToolStripMenuItem.Click
        LineType(GridPen, 3)
        GridCall2(CType(sender, ToolStripMenuItem), 线型ToolStripMenuItem)
        GridCall()
    End Sub
    Private Sub 长段线ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 长段线ToolStripMenuItem.Click
        LineType(GridPen, 4)
        GridCall2(CType(sender, ToolStripMenuItem), 线型ToolStripMenuItem)
        GridCall()
    End Sub
#End Region
    ''' <summary>
    ''' Public, so the window-size handler below can call it directly. While a redraw is running,
    ''' before startup completes, or while a mouse operation is active, it does not redraw fully. In
    ''' those states it only paints the bare axes, and only when there is no curve data yet.
    ''' </summary>
    Public Sub DrawCurve_SizeChanged()
        If IsRun Or (Not StartOK) Or MouseType <> 0 Then
            If Lines(0) Is Nothing AndAlso IsRun = False Then
                IsRun = True : GetBitSize() : DrawAxis()
                ' P_Main gets its own copy of Bit_Axis, and the old image is disposed before it is
                ' replaced.
                Dim axisCopy As New Bitmap(Bit_Axis)
                P_Main.Image.Dispose() : P_Main.Image = axisCopy
                GC.Collect() : IsRun = False
            End If
            Return
        End If
        ' If either dimension is 100 pixels or less, the control is not redrawn at all.
        If Me.Width > 100 And Me.Height > 100 Then
            Application.DoEvents() : IsRun = True : GetBitSize() : DrawAxis()
            ' In a single-line If, every colon-separated statement falls under the condition.
            ' SelectIJ and DrawSelect therefore both run only when selection is on, and SelectIJ
            ' first turns the stored positions into pixels for the new size.
            AllCall() : If IsSelectArea Then SelectIJ() : DrawSelect()
            UpData() : IsRun = False
        End If
    End Sub
    Private Sub ToolStripMenuItem5_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem5.Click
        ' The toggle text always names the next action: "隐藏" (hide) while the title is shown.
        ' Showing or hiding the title changes the layout, so GetBitSize runs before the drawing
        ' steps.
        IsShowTitle = Not IsShowTitle
        If IsShowTitle Then ToolStripMenuItem5.Text = "隐藏" Else ToolStripMenuItem5.Text = "显示"
        GetBitSize() : DrawAxis() : AllCall() : UpData()
    End Sub
    Private Sub 隐藏ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 隐藏ToolStripMenuItem1.Click
        ' Only DrawAxis and UpData run again here; layout and curves are not recalculated.
        IsFillLine = Not IsFillLine
        If IsFillLine Then 隐藏ToolStripMenuItem1.Text = "隐藏" Else 隐藏ToolStripMenuItem1.Text = "显示"
        DrawAxis() : UpData()
    End Sub
    ''' <summary>
    ''' The menu is suppressed when Lines(0) has no data or when the right-click lands outside the
    ''' plot rectangle. The edges count as inside: with Bit_Draw_x = 50 and Bit_Draw_w = 400, X
    ''' values from 50 to 450 open the menu.
    ''' </summary>
    Private Sub ContextMenuStripM_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStripM.Opening
        If Lines(0) Is Nothing Then
            e.Cancel = True : Return
        End If
        Dim pm As Point = P_Main.PointToClient(MousePosition)
        If pm.X < Bit_Draw_x Or pm.X > Bit_Draw_x + Bit_Draw_w Then e.Cancel = True : Return
        If pm.Y < Bit_Draw_y Or pm.Y > Bit_Draw_y + Bit_Draw_h Then e.Cancel = True : Return
    End Sub
    Private Sub 文本ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 文本ToolStripMenuItem1.Click
        ' The trimmed title is stored even while the x axis is hidden. The single-line If redraws
        ' only when the axis is visible.
        Dim ret As String = FunCall.Invoke("x轴名称", "x轴", Axis_X_Text) : Axis_X_Text = Trim(ret)
        If IsShowXAxis Then DrawAxis() : UpData()
    End Sub
    Private Sub 隐藏ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles 隐藏ToolStripMenuItem2.Click
        ' Toggling an axis changes the plot area, so the whole chain runs, starting with
        ' GetBitSize.
        IsShowXAxis = Not IsShowXAxis
        If IsShowXAxis Then 隐藏ToolStripMenuItem2.Text = "隐藏" Else 隐藏ToolStripMenuItem2.Text = "显示"
        GetBitSize() : DrawAxis() : AllCall() : UpData()
    End Sub
    Private Sub 文本ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles 文本ToolStripMenuItem2.Click
        Dim ret As String = FunCall.Invoke("y轴名称", "y轴", Axis_Y_Left_Text) : Axis_Y_Left_Text = Trim(ret)
        If IsShowLeftYAxis Then DrawAxis() : UpData()
    End Sub
    Private Sub 隐藏ToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles 隐藏ToolStripMenuItem3.Click
        IsShowLeftYAxis = Not IsShowLeftYAxis
        If IsShowLeftYAxis Then 隐藏ToolStripMenuItem3.Text = "隐藏" Else 隐藏ToolStripMenuItem3.Text = "显示"
        GetBitSize() : DrawAxis() : AllCall() : UpData()
    End Sub
    Private Sub 隐藏ToolStripMenuItem4_Click(sender As Object, e As EventArgs) Handles 隐藏ToolStripMenuItem4.Click
        IsShowRightYAxis = Not IsShowRightYAxis
        If IsShowRightYAxis Then 隐藏ToolStripMenuItem4.Text = "隐藏" Else 隐藏ToolStripMenuItem4.Text = "显示"
        GetBitSize() : DrawAxis() : AllCall() : UpData()
    End Sub
    Private Sub 文本ToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles 文本ToolStripMenuItem3.Click
        Dim ret As String = FunCall.Invoke("y2轴名称", "y2轴", Axis_Y_Right_Text) : Axis_Y_Right_Text = Trim(ret)
        If IsShowRightYAxis Then DrawAxis() : UpData()
    End Sub
    ''' <summary>
    ''' t.OwnerItem is used as the radio group. The handlers below pass these codes: 0 数值, 1 时分秒, 2
    ''' 时分, 3 年月日, 4 月日, 5 日时分, 7 年月日时分, 8 年月. The axis is redrawn only while it is visible.
    ''' </summary>
    Private Sub SetTime(ByVal Type As Byte, ByRef t As ToolStripMenuItem)
        GridCall2(t, CType(t.OwnerItem, ToolStripMenuItem))
        Axis_X_Format = Type
        If IsShowXAxis Then DrawAxis() : UpData()
    End Sub
    Private Sub 数值ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 数值ToolStripMenuItem.Click
        SetTime(0, CType(sender, ToolStripMenuItem))
    End Sub
    Private Sub 时分ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 时分ToolStripMenuItem.Click
        SetTime(2, CType(sender, ToolStripMenuItem))
    End Sub
    Private Sub 月日ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 月日ToolStripMenuItem.Click
        SetTime(4, CType(sender, ToolStripMenuItem))
    End Sub
    Private Sub 年月ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 年月ToolStripMenuItem.Click
        SetTime(8, CType(sender, ToolStripMenuItem))
    End Sub
    Private Sub 时分秒ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 时分秒ToolStripMenuItem.Click
        SetTime(1, CType(sender, ToolStripMenuItem))
    End Sub
    Private Sub 日时分ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 日时分ToolStripMenuItem.Click
        SetTime(5, CType(sender, ToolStripMenuItem))
    End Sub
    Private Sub 年月日ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 年月日ToolStripMenuItem.Click
        SetTime(3, CType(sender, ToolStripMenuItem))
    End Sub
    Private Sub 年月日时分ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 年月日时分ToolStripMenuItem.Click
        SetTime(7, CType(sender, ToolStripMenuItem))
    End Sub
    Private Sub 开启ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 开启ToolStripMenuItem.Click
        ' Turning selection mode on also clears IsPath and resets its menu text, so the two modes
        ' are never both on after this handler.
        IsSelectArea = Not IsSelectArea
        If IsSelectArea Then 开启ToolStripMenuItem.Text = "关闭" Else 开启ToolStripMenuItem.Text = "开启"
        If IsSelectArea Then
            If IsPath Then
                IsPath = False : 开启ToolStripMenuItem1.Text = "开启"
            End If
            AllCall() : DrawSelect() : UpData()
        Else
            AllCall() : UpData()
        End If
    End Sub
    Private Sub 新建ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 新建ToolStripMenuItem.Click
        Dim sc As New ClassSelect
        ' The new area starts at 3/8 to 5/8 of the plot. For example, Bit_Draw_w = 800 gives i =
        ' 300 and j = 500, and MinX = 0 with MaxX = 80 gives A = 30 and B = 50.
        sc.i = CInt(Bit_Draw_w * 3 / 8) : sc.j = CInt(Bit_Draw_w * 5 / 8)
        sc.A = MinX + (MaxX - MinX) * 3 / 8 : sc.B = MinX + (MaxX - MinX) * 5 / 8
        Dim l As Integer = SelectArea.Length
        ' The array grows by one. Slot 0 holds the placeholder created by 清空, so real areas start
        ' at index 1, and SelectIJ loops from 1.
        ReDim Preserve SelectArea(l)
        SelectArea(l) = sc
        开启ToolStripMenuItem.Text = "关闭"
        If IsPath Then IsPath = False : 开启ToolStripMenuItem1.Text = "开启"
        IsSelectArea = True
        AllCall() : DrawSelect() : UpData()
        ' Finds the lowest free name "选区N". The scan covers indices 1 to Length-2, which skips the
        ' entry just added, and restarts after every clash. With 选区1 and 选区2 already present, l
        ' goes 1, 2, 3 and the result is 选区3.
        l = 1
Loop0:
        sc.Name = "选区" + l.ToString
        For i As Integer = 1 To SelectArea.Length - 2
            If sc.Name = SelectArea(i).Name Then l += 1 : GoTo Loop0
        Next
        Dim c As ToolStripMenuItem = CType(ToolStripMenuItem7.DropDownItems.Add(sc.Name), ToolStripMenuItem)
        ' The tooltip holds the area's array index as text. The three sub-item handlers read it
        ' back through t.OwnerItem.ToolTipText.
        c.ToolTipText = (SelectArea.Length - 1).ToString
        AddHandler CType(c.DropDownItems.Add("隐藏"), ToolStripMenuItem).Click, AddressOf SelectShowClick
        AddHandler CType(c.DropDownItems.Add("背景"), ToolStripMenuItem).Click, AddressOf SelectBackColorClick
        AddHandler CType(c.DropDownItems.Add("线色"), ToolStripMenuItem).Click, AddressOf SelectLineColorClick
    End Sub
    ''' <summary>
    ''' Left/Right move along x; Up/Down move along y. The IsRun flag drops keys that arrive while
    ''' a move is still running.
    ''' </summary>
    Private Sub DrawCurve_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles P_Main.PreviewKeyDown
        If Lines(0) Is Nothing Then Return
        If IsMoveXY = False Or IsRun Then Return
        IsRun = True : Application.DoEvents()
        ' IsMoveX chooses the axis. Any other key does nothing, but IsRun is still set and then
        ' cleared.
        If IsMoveX Then
            If e.KeyValue = Keys.Left Then
                MoveLine_X_Call(-1, False)
            ElseIf e.KeyValue = Keys.Right Then
                MoveLine_X_Call(1, False)
            End If
        Else
            If e.KeyValue = Keys.Up Then
                MoveLine_Y_Call(1, False)
            ElseIf e.KeyValue = Keys.Down Then
                MoveLine_Y_Call(-1, False)
            End If
        End If
        IsRun = False
    End Sub
    Private Sub 导出数据ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 导出数据ToolStripMenuItem.Click
        Dim i As Integer : Dim j As Integer : Dim MAXJ As Integer = Lines.Length
        ' When Lines(0) has unequal x and y lengths, it is treated as the holder of the shared x
        ' data, and the search for a visible curve starts at index 1.
        If Lines(0).x.Length = Lines(0).y.Length Then
            i = 0
        Else
            i = 1
        End If
        For i = i To MAXJ - 1
            If (Lines(i).IsShowDataPoint Or Lines(i).IsShowLine) Then Exit For
        Next
        ' i equals MAXJ only when the loop finished without finding a curve whose points or line
        ' are shown.
        If i = MAXJ Then MessageBox.Show("没有可显示曲线数据进行导出") : Return
        Dim ss As New SaveFileDialog : Dim fs As FileStream : Dim d(0) As Byte : Dim dl As Byte = 0 : Dim ssb As New StringBuilder
        ' The default name joins year, month, day and hour with no zero padding, so month 5
        ' becomes "5", not "05".
        ss.Filter = "*.txt|*.txt" : ss.FileName = Now.Year.ToString + "_" + Now.Month.ToString + "_" + Now.Day.ToString + "_" + Now.Hour.ToString
        If ss.ShowDialog = DialogResult.OK Then
            ' FileMode.CreateNew fails on an existing file, so any file already there is deleted
            ' first.
            If My.Computer.FileSystem.FileExists(ss.FileName) Then My.Computer.FileSystem.DeleteFile(ss.FileName)
            fs = New FileStream(ss.FileName, FileMode.CreateNew)
            ' Shared-x layout: one x vector is written, followed by a y<i> vector for each visible
            ' line, and every vector is cut to indices 0 to MAXJ. When TimeAddLong is nonzero, the
            ' upper index is TimeAddIndex - 1 instead of the full x length.
            If Lines(0).x.Length > Lines(0).y.Length Then
                If TimeAddLong <> 0 Then
                    MAXJ = TimeAddIndex - 1
                Else
                    MAXJ = Lines(0).x.Length - 1
                End If
                With Lines(0)
                    ssb.Append("x = [" + .x(0).ToString)
                    For j = 1 To MAXJ
                        ssb.Append("," + .x(j).ToString) : dl += 1
                        ' Every 129 appended values the buffer is encoded as UTF-8 and written
                        ' out, which keeps the StringBuilder small. The Byte counter is reset long
                        ' before it could pass 255.
                        If dl > 128 Then
                            dl = 0 : d = System.Text.Encoding.UTF8.GetBytes(ssb.ToString) : ssb.Clear()
                            fs.Write(d, 0, d.Length)
                        End If
                    Next
                End With
                For i = 1 To Lines.Length - 1
                    With Lines(i)
                        If (.IsShowDataPoint Or .IsShowLine) Then
                            ssb.Append("];" + vbCrLf + "y" + i.ToString + " = [" + .y(0).ToString)
                            For j = 1 To MAXJ
                                ssb.Append("," + .y(j).ToString) : dl += 1
                                If dl > 128 Then
                                    dl = 0 : d = System.Text.Encoding.UTF8.GetBytes(ssb.ToString) : ssb.Clear()
                                    fs.Write(d, 0, d.Length)
                                End If
                            Next
                        End If
                    End With
                Next
                ' Closes the last vector. A two-point export therefore reads: x = [0,1];, a line
                ' break, then y1 = [5,6];.
                ssb.Append("];") : d = System.Text.Encoding.UTF8.GetBytes(ssb.ToString)
                fs.Write(d, 0, d.Length)
            Else
                ' Per-line layout: each visible line writes its own x and y vectors, numbered from
                ' 1 (x1, y1 for Lines(0)), with the length taken from that line's x array.
                For i = 0 To Lines.Length - 1
                    With Lines(i)
                        If (.IsShowDataPoint Or .IsShowLine) Then
                            MAXJ = .x.Length - 1
                            ssb.Append("x" + (i + 1).ToString + " = [" + .x(0).ToString) : dl = 0
                            For j = 1 To MAXJ
                                ssb.Append("," + .x(j).ToString) : dl += 1
                                If dl > 128 Then
                                    dl = 0 : d = System.Text.Encoding.UTF8.GetBytes(ssb.ToString) : ssb.Clear()
                                    fs.Write(d, 0, d.Length)
                                End If
                            Next
                            ssb.Append("];" + vbCrLf + "y" + (i + 1).ToString + " = [" + .y(0).ToString)
                            For j = 1 To MAXJ
                                ssb.Append("," + .y(j).ToString) : dl += 1
                                If dl > 128 Then
                                    dl = 0 : d = System.Text.Encoding.UTF8.GetBytes(ssb.ToString) : ssb.Clear()
                                    fs.Write(d, 0, d.Length)
                                End If
                            Next
                            ssb.Append("];" + vbCrLf) : d = System.Text.Encoding.UTF8.GetBytes(ssb.ToString) : ssb.Clear()
                            fs.Write(d, 0, d.Length)
                        End If
                    End With
                Next
            End If
            ' The stream is closed before GotoFileAndSelectFile runs, so every buffered byte is
            ' already in the file.
            fs.Close() : GotoFileAndSelectFile(ss.FileName)
        End If
    End Sub
    ''' <summary>
    ''' Checks that x is monotone (marked incremental, or tested as increasing or decreasing) and
    ''' then that every line shares the x of Lines(0). Each result is cached in X_IsMonotone and
    ''' X_IsSame. On failure it shows a message and returns False.
    ''' </summary>
    Private Function CheckMonotone() As Boolean
        If Lines Is Nothing Then Return False
        If Lines(0).X_IsMonotone = False Then
            If Lines(0).X_Is_Incremental Then
                Lines(0).X_IsMonotone = True
            ElseIf Data_Is_Incremental(Lines(0).x) Then
                Lines(0).X_IsMonotone = True
            ElseIf Data_Is_Decrease(Lines(0).x) Then
                Lines(0).X_IsMonotone = True
            Else
                MessageBox.Show("x非单调序列,不支持开启此功能") : Return False
            End If
        End If
        ' Once X_IsSame is cached, or when there is a single line, the per-line comparison is
        ' skipped.
        If X_IsSame Or Lines.Length = 1 Then Return True
        For i As Integer = 1 To Lines.Length - 1
            If XIsSame(Lines(0), Lines(i)) = False Then MessageBox.Show("所有曲线x必须完全一致,才能开启此功能") : Return False
        Next
        X_IsSame = True : Return True
    End Function
    ''' <summary>
    ''' A shared array reference matches at once. Otherwise the lengths must match and every element
    ''' must agree within an absolute 1e-14, so 1.0 and 1.0 + 1e-13 count as different.
    ''' </summary>
    Private Function XIsSame(ByRef p1 As ClassLine, ByRef p0 As ClassLine) As Boolean
        If p1.x Is p0.x Then Return True
        If p1.x.Length <> p0.x.Length Then Return False
        For i As Integer = 0 To p0.x.Length - 1
            If Math.Abs(p0.x(i) - p1.x(i)) > 0.00000000000001 Then Return False
        Next
        Return True
    End Function
    Private Sub 开启ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles 开启ToolStripMenuItem2.Click
        ' Only turning the feature on is checked. Turning it off always succeeds, and the form is
        ' hidden rather than closed.
        If valueIsShow = False Then
            If CheckMonotone() = False Then Return
        End If
        valueIsShow = Not valueIsShow
        If valueIsShow Then
            开启ToolStripMenuItem2.Text = "关闭"
            FormShow()
        Else
            开启ToolStripMenuItem2.Text = "开启"
            If formObj IsNot Nothing Then formObj.Hide()
        End If
    End Sub
    Private Sub ToolStrip窗口尺寸_Click(sender As Object, e As EventArgs) Handles ToolStrip窗口尺寸.Click
        ' Expects "width,height", for example "800,600". Anything that does not split into exactly
        ' two integers is ignored.
        Dim sr() As String = FunCall.Invoke("窗口尺寸", "尺寸", formPlot.Width.ToString + "," + formPlot.Height.ToString).Split(CType(",", Char()))
        If sr.Length <> 2 Then Return
        Dim newW As Integer : Dim newH As Integer
        If Integer.TryParse(sr(0), newW) = False OrElse Integer.TryParse(sr(1), newH) = False Then Return
        ' Each dimension must be from 2 to 8191. The flag becomes True when either dimension
        ' actually changes, and only then is the control redrawn.
        If newW > 1 And newH > 1 And newW < 8192 And newH < 8192 Then
            Dim same As Boolean = False
            If newW <> formPlot.Width Then formPlot.Width = newW : same = True
            If newH <> formPlot.Height Then formPlot.Height = newH : same = True
            If same Then DrawCurve_SizeChanged()
        End If
    End Sub
    Private Sub 颜色ToolStripMenuItem6_Click(sender As Object, e As EventArgs) Handles 颜色ToolStripMenuItem6.Click
        Dim d As New ColorDialog
        ' Only the pen colour changes here; no redraw is triggered, so the new colour shows on the
        ' next draw that uses valueLinePen.
        d.Color = valueLinePen.Color
        If d.ShowDialog() = DialogResult.OK Then
            valueLinePen.Color = d.Color
        End If
    End Sub
    Private Sub UpdateAxisDraw()
        ' GetMaxMinStep(True) runs first so that the new start or step values reach the axis range
        ' before layout and drawing.
        GetMaxMinStep(True) : GetBitSize() : DrawAxis() : AllCall()
        If IsSelectArea Then DrawSelect()
        UpData()
    End Sub
    ''' <summary>
    ''' A value of -1e100 or below, such as NegativeInfinity, means automatic. The prompt is
    ''' prefilled only when a value is set, and spaces are removed before parsing. Returns True only
    ''' when refStart changed. For example, with a current value of 10, input "10" returns False,
    ''' while empty input resets to NegativeInfinity and returns True. Empty input when the value is
    ''' already automatic returns False. With paramOver0, values below 1e-12 are rejected.
    ''' </summary>
    Private Function SetAxisParam(ByRef refStart As Double, ByRef tip As String, Optional paramOver0 As Boolean = False) As Boolean
        Dim s As String = "" : If refStart > -1.0E+100 Then s = refStart.ToString
        s = FunCall.Invoke("设置" + tip, "如果为空,程序将自动设置", s).Replace(" ", "")
        If s = "" Then
            If refStart > -1.0E+100 Then refStart = Double.NegativeInfinity : Return True
        Else
            Dim d As Double
            If Double.TryParse(s, d) Then
                If Math.Abs(d - refStart) < 0.000000000001 Then
                    Return False
                ElseIf paramOver0 AndAlso d < 0.000000000001 Then
                    MessageBox.Show("参数必须大于0", "出错") : Return False
                Else
                    refStart = d : Return True
                End If
            Else
                MessageBox.Show("参数有误", "出错")
            End If
        End If
        Return False
    End Function
    Private Sub 起始位置ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 起始位置ToolStripMenuItem.Click
        If SetAxisParam(Axis_X_Start, "横轴起始位置") Then UpdateAxisDraw()
    End Sub
    Private Sub 起始位置ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 起始位置ToolStripMenuItem1.Click
        If SetAxisParam(Axis_Y_Left_Start, "左纵轴起始位置") Then UpdateAxisDraw()
    End Sub
    Private Sub 起始位置ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles 起始位置ToolStripMenuItem2.Click
        If SetAxisParam(Axis_Y_Right_Start, "右纵轴起始位置") Then UpdateAxisDraw()
    End Sub
    Private Sub 坐标间隔ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 坐标间隔ToolStripMenuItem.Click
        If SetAxisParam(Axis_X_Step, "横轴间隔", True) Then UpdateAxisDraw()
    End Sub
    Private Sub 坐标间隔ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 坐标间隔ToolStripMenuItem1.Click
        If SetAxisParam(Axis_Y_Left_Step, "左纵轴间隔", True) Then UpdateAxisDraw()
    End Sub
    Private Sub 坐标间隔ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles 坐标间隔ToolStripMenuItem2.Click
        If SetAxisParam(Axis_Y_Right_Step, "右纵轴间隔", True) Then UpdateAxisDraw()
    End Sub
    Private Sub SelectLineColorClick(t As ToolStripMenuItem, e As EventArgs)
        ' The area index comes from the parent item's tooltip, which 新建ToolStripMenuItem_Click
        ' sets.
        Dim sc As ClassSelect = SelectArea(CInt(t.OwnerItem.ToolTipText))
        Dim d As New ColorDialog
        d.Color = sc.Pen.Color
        If d.ShowDialog() = DialogResult.OK Then
            sc.Pen.Color = d.Color
            ' Redraws only in selection mode, for a shown area with A or B strictly inside (MinX,
            ' MaxX). With MinX = 0 and MaxX = 100, A = -10 and B = 50 redraws, while A = -10 and B
            ' = 120 does not.
            If IsSelectArea And ((sc.A < MaxX And sc.A > MinX) Or (sc.B < MaxX And sc.B > MinX)) And sc.IsShow Then
                DrawSelect() : UpData()
            End If
        End If
    End Sub
    Private Sub SelectBackColorClick(t As ToolStripMenuItem, e As EventArgs)
        Dim sc As ClassSelect = SelectArea(CInt(t.OwnerItem.ToolTipText))
        Dim d As New ColorDialog
        d.Color = sc.BackColor.Color
        If d.ShowDialog() = DialogResult.OK Then
            sc.BackColor.Color = d.Color
            If IsSelectArea And ((sc.A < MaxX And sc.A > MinX) Or (sc.B < MaxX And sc.B > MinX)) And sc.IsShow Then
                DrawSelect() : UpData()
            End If
        End If
    End Sub
    Private Sub SelectShowClick(t As ToolStripMenuItem, e As EventArgs)
        Dim sc As ClassSelect = SelectArea(CInt(t.OwnerItem.ToolTipText))
        sc.IsShow = Not sc.IsShow
        If sc.IsShow Then t.Text = "隐藏" Else t.Text = "显示"
        ' There is no IsShow test here, because hiding an area needs a redraw just as showing one
        ' does.
        If IsSelectArea And ((sc.A < MaxX And sc.A > MinX) Or (sc.B < MaxX And sc.B > MinX)) Then
            DrawSelect() : UpData()
        End If
    End Sub
    ''' <summary>
    ''' Turns each area's A and B into pixel offsets. For example, A = 30, MinX = 0 and Zoom_X = 10
    ''' give i = 300. CInt rounds halves to the nearest even number.
    ''' </summary>
    Private Sub SelectIJ()
        For i As Integer = 1 To SelectArea.Length - 1
            With SelectArea(i)
                .i = CInt((.A - MinX) * Zoom_X) : .j = CInt((.B - MinX) * Zoom_X)
            End With
        Next
    End Sub
    Private Sub 清空ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 清空ToolStripMenuItem.Click
        ' Resets to the single placeholder slot that 新建 builds on. Dropdown items beyond the first
        ' five are the per-area entries 新建 appended, so those are removed.
        SelectArea = New ClassSelect(0) {} : SelectIndex = 0
        Dim l As Integer = ToolStripMenuItem7.DropDownItems.Count
        While l > 5
            l -= 1 : ToolStripMenuItem7.DropDownItems.RemoveAt(l)
        End While
        If IsSelectArea Then DrawSelect() : UpData()
    End Sub
    Private Sub 黑白ToolStripMenuItem_Click(t As ToolStripMenuItem, e As EventArgs) Handles 黑白ToolStripMenuItem.Click
        ' The handler takes the sender typed as ToolStripMenuItem so it can reach OwnerItem for
        ' the radio update before applying style 0.
        GridCall2(t, CType(t.OwnerItem, ToolStripMenuItem)) : SetStyleDraw(0)
    End Sub
End Class
