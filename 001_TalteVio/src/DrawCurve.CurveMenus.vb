' DrawCurve handles the per-curve context-menu commands: selection statistics, Y-axis side, line
' and marker style, colour, width, visibility, export and renaming. Each handler finds its curve
' by converting to an integer the ToolTipText of the curve's top menu item, reached through one,
' two or three OwnerItem steps depending on how deep the clicked item sits. It changes a ClassLine
' field or the menu's own enabled states, then repaints in a fixed order: DrawLabel when labels
' are shown, AllCall, DrawSelect when a selection exists, then UpData. updateDraw wraps that
' order, and the axis handler adds GetBitSize and DrawAxis before it. Renaming a curve also
' updates the other menus that list curves under the same tooltip key.
Partial Public Class DrawCurve
    Inherits UserControl





    ''' <summary>
    ''' Shows the median, mean, maximum or minimum (chosen by t.Text) of this curve's y values whose
    ''' x lies inside the selection area. The selection index is kept in the tooltip of the first
    ''' item of the submenu two levels above t, which Index_Click writes.
    ''' </summary>
    Private Sub MatchTest(ByRef t As ToolStripMenuItem)
        Dim Line As ClassLine = Lines(CType(t.OwnerItem.OwnerItem.OwnerItem.ToolTipText, Integer))
        Dim Line2 As ClassLine
        Dim Index As Integer = CType(CType(t.OwnerItem.OwnerItem, ToolStripMenuItem).DropDownItems(0).ToolTipText, Integer)

        ' An index past the end of SelectArea is rejected before any bounds are read.
        If SelectArea.Length() <= Index Then
            MessageBox.Show("当前选区索引无效,请重新设置后再进行此操作")
            Return
        End If

        Dim A As Double
        Dim B As Double
        ' Orders the two selection edges so that A is always the upper x bound and B the lower,
        ' whichever way the area was dragged.
        If SelectArea(Index).A > SelectArea(Index).B Then
            A = SelectArea(Index).A
            B = SelectArea(Index).B
        Else
            B = SelectArea(Index).A
            A = SelectArea(Index).B
        End If


        ' If this curve's x and y lengths differ, x is taken from Lines(0) and y from this curve.
        If Line.x.Length() = Line.y.Length() Then
            Line2 = Line
        Else
            Line2 = Lines(0)
        End If

        Dim Max As Integer
        ' With TimeAddLong non-zero, only the first TimeAddIndex samples are searched, so Max is
        ' the last filled slot rather than the end of the array.
        If TimeAddLong <> 0 Then
            Max = TimeAddIndex - 1
        Else
            Max = Line2.x.Length() - 1
        End If

        Dim L As Integer
        ' Linear scan for L, the first sample with x >= B. If none qualifies, the For loop ends
        ' with L = Max + 1.
        For L = 0 To Max
            If Line2.x(L) >= B Then
                Exit For
            End If
        Next
        ' Clamps the no-match case to the last sample, which then yields a single-point result
        ' below.
        If L > Max Then
            L = Max
        End If

        ' Walks Max down to the last sample with x <= A, stopping at L so the range never becomes
        ' empty. For example, x = 0,1,2,3,4 with B = 0.5 and A = 2.5 gives L = 1 and Max = 2.
        While L < Max
            If Line2.x(Max) <= A Then
                Exit While
            End If
            Max = Max - 1
        End While

        ' A one-sample range skips the statistics and reports that sample's y.
        If L = Max Then
            A = Line.y(L)
        Else
            Select Case t.Text
                Case "中位数"

                    ' Copies y(L..Max) into a local array and insertion-sorts it as each value
                    ' arrives, swapping it left until it meets a smaller or equal value. Line.y
                    ' itself is left untouched.
                    Dim Len As Integer = Max - L
                    Dim y(Len) As Double
                    Dim i, j As Integer
                    Dim k As Double
                    For i = 0 To Len
                        y(i) = Line.y(i + L)

                        For j = i - 1 To 0 Step -1
                            If y(j + 1) < y(j) Then
                                k = y(j)
                                y(j) = y(j + 1)
                                y(j + 1) = k
                            Else
                                Exit For
                            End If
                        Next
                    Next
                    ' Len / 2 is a Double, which VB rounds to even when used as an index. Len = 2
                    ' (three values 3,1,2 sorted to 1,2,3) gives index 1, which is 2. Len = 3
                    ' gives 1.5, rounded to index 2, and Len = 5 gives 2.5, rounded to index 2.
                    A = y(Len / 2)
                Case "平均值"
                    A = Line.y(L)
                    ' B is reused as the sample count. For L = 1 and Max = 2, B = 2 and the sum of
                    ' y(1) and y(2) is divided by 2.
                    B = Max - L + 1
                    For L = L + 1 To Max
                        A = A + Line.y(L)
                    Next
                    A = A / B
                Case "最大值"
                    A = Line.y(L)
                    For L = L + 1 To Max
                        If A < Line.y(L) Then
                            A = Line.y(L)
                        End If
                    Next
                Case "最小值"
                    A = Line.y(L)
                    For L = L + 1 To Max
                        If A > Line.y(L) Then
                            A = Line.y(L)
                        End If
                    Next
            End Select

        End If

        ' Shows the result as the menu caption followed by the value.
        MessageBox.Show(t.Text + " = " + A.ToString)
    End Sub

    Private Sub Match_Click(t As ToolStripMenuItem, e As EventArgs)
        MatchPath(t)
    End Sub
    Private Sub Test_Click(t As ToolStripMenuItem, e As EventArgs)
        MatchTest(t)
    End Sub

    ''' <summary>
    ''' Stores the chosen selection index in this item's own ToolTipText, where MatchTest reads it
    ''' back.
    ''' </summary>
    Private Sub Index_Click(t As ToolStripMenuItem, e As EventArgs)
        Dim Line As ClassLine = Lines(CType(t.OwnerItem.OwnerItem.ToolTipText, Integer))
        Dim index As Integer
        ' The string returned by FunCall.Invoke, given the current tooltip as its third argument,
        ' must parse as an integer. Anything else leaves the stored index unchanged.
        If Integer.TryParse(FunCall.Invoke("设置对应选区索引", "索引", t.ToolTipText), index) Then
            ' Accepts only 1 through SelectArea.Length - 1, so index 0 can never be stored here.
            If index < 1 Or index >= SelectArea.Length Then

                MessageBox.Show("当前设置无效")
                Return
            End If
            t.ToolTipText = index.ToString()
        Else
            MessageBox.Show("当前设置无效")
        End If

    End Sub

    ''' <summary>
    ''' Moves the curve between the left and right Y axes and relabels the item with the opposite
    ''' action. It creates the target axis scale if that axis is not yet shown, and hides the axis
    ''' the curve left once no other counted curve still uses it.
    ''' </summary>
    Private Sub SetToRight_Click(t As ToolStripMenuItem, e As EventArgs)
        ' The tooltip string is converted to an integer implicitly here, rather than with CType as
        ' in the other handlers.
        Dim Line As ClassLine = Lines(t.OwnerItem.ToolTipText)
        Dim index As Integer

        If Line.YAxisIsLeft Then
            t.Text = "置左纵轴"
            Line.YAxisIsLeft = False

            '如果右轴刻度不存在
            If IsShowRightYAxis = False Then
                IsShowRightYAxis = True
                Line.GetMaxMin()
                MaxYRight = Line.Max_y
                MinYRight = Line.Min_y
                GetStep(MaxYRight, MinYRight, Y_Right_Start, Y_Right_Step)
            End If

            IsDoubleYAxis = True '位于右边时判断双Y轴

            '将每条线往左枚举，看是否需要隐藏本来左轴
            If DrawType = 0 AndAlso X_IsSame Then
                index = 1
            Else
                index = 0
            End If
            While index < Lines.Length
                If Lines(index).YAxisIsLeft Then
                    ' -1 marks "some counted curve still uses the left axis"; any other final
                    ' value means none does and the left axis is hidden.
                    index = -1
                    Exit While
                End If
                index = index + 1
            End While

            If index <> -1 Then
                IsShowLeftYAxis = False
            End If


        Else
            t.Text = "置右纵轴"
            Line.YAxisIsLeft = True

            ' Mirror of the right-axis branch: a missing left axis is rebuilt from this curve's
            ' range.
            If IsShowLeftYAxis = False Then
                IsShowLeftYAxis = True
                Line.GetMaxMin()
                MaxYLeft = Line.Max_y
                MinYLeft = Line.Min_y
                GetStep(MaxYLeft, MinYLeft, Y_left_Start, Y_Left_Step)
            End If

            '将每条线往左枚举，看是否需要隐藏本来右轴
            If DrawType = 0 AndAlso X_IsSame Then
                index = 1
            Else
                index = 0
            End If
            While index < Lines.Length
                If Lines(index).YAxisIsLeft = False Then
                    index = -1
                    Exit While
                End If
                index = index + 1
            End While
            If index <> -1 Then
                IsShowRightYAxis = False
            End If

        End If

        ' Showing or hiding an axis changes the layout, so the bitmap size and axes are recomputed
        ' before the curves, selection and screen are repainted.
        GetBitSize()
        DrawAxis()
        AllCall()
        If IsSelectArea Then
            DrawSelect()
        End If
        UpData()
    End Sub

    ''' <summary>
    ''' Applies line style code Type_ to the curve's pen. Code 128 also marks the line hidden, and
    ''' codes 0 to 4 show it.
    ''' </summary>
    Private Sub LineCall(ByRef p As ClassLine, Type_ As Byte)
        LineType(p.Pen, Type_)
        p.IsShowLine = (Type_ <> 128)
        ' Forced, because updateDraw would skip a curve whose line was just hidden.
        updateDraw(p, True)
    End Sub


    ''' <summary>
    ''' The fill and no-fill items act as a pair: the current choice is the disabled one, and the
    ''' other is re-enabled.
    ''' </summary>
    Private Sub DataPoint_Fill_Click(t As ToolStripMenuItem, e As EventArgs)
        Dim Line As ClassLine = Lines(CType(t.OwnerItem.OwnerItem.OwnerItem.ToolTipText, Integer))
        Dim owner = CType(t.OwnerItem, ToolStripMenuItem)
        t.Enabled = False
        owner.DropDownItems(1).Enabled = True
        Line.DataPoint_IsFill = True

        ' Marker changes are repainted only when markers are visible, because otherwise nothing on
        ' screen changes.
        If Line.IsShowDataPoint Then
            If IsShowLabel Then
                DrawLabel()
            End If
            AllCall()
            If IsSelectArea Then
                DrawSelect()
            End If
            UpData()
        End If

    End Sub

    Private Sub DataPoint_NoFill_Click(t As ToolStripMenuItem, e As EventArgs)
        Dim Line As ClassLine = Lines(CType(t.OwnerItem.OwnerItem.OwnerItem.ToolTipText, Integer))
        Dim owner = CType(t.OwnerItem, ToolStripMenuItem)
        t.Enabled = False
        owner.DropDownItems(0).Enabled = True
        Line.DataPoint_IsFill = False

        If Line.IsShowDataPoint Then
            If IsShowLabel Then
                DrawLabel()
            End If
            AllCall()
            If IsSelectArea Then
                DrawSelect()
            End If
            UpData()
        End If
    End Sub


    ''' <summary>
    ''' The marker-shape items share one submenu. Re-enabling every sibling and then disabling the
    ''' clicked one leaves exactly one disabled item showing the current shape. This shape is code
    ''' 1; the others use 0, 2, 3 and 4.
    ''' </summary>
    Private Sub DataPoint_Circle_Click(t As ToolStripMenuItem, e As EventArgs)
        Dim Line As ClassLine = Lines(CType(t.OwnerItem.OwnerItem.OwnerItem.ToolTipText, Integer))
        Dim owner = CType(t.OwnerItem, ToolStripMenuItem)
        For Each item In owner.DropDownItems
            item.Enabled = True
        Next
        t.Enabled = False
        Line.DataPoint_Type = 1

        If Line.IsShowDataPoint Then
            If IsShowLabel Then
                DrawLabel()
            End If
            AllCall()
            If IsSelectArea Then
                DrawSelect()
            End If
            UpData()
        End If
    End Sub

    Private Sub DataPoint_NoCircle_Click(t As ToolStripMenuItem, e As EventArgs)
        Dim Line As ClassLine = Lines(CType(t.OwnerItem.OwnerItem.OwnerItem.ToolTipText, Integer))
        Dim owner = CType(t.OwnerItem, ToolStripMenuItem)
        For Each item In owner.DropDownItems
            item.Enabled = True
        Next
        t.Enabled = False
        Line.DataPoint_Type = 0

        If Line.IsShowDataPoint Then
            If IsShowLabel Then
                DrawLabel()
            End If
            AllCall()
            If IsSelectArea Then
                DrawSelect()
            End If
            UpData()
        End If
    End Sub


    Private Sub DataPoint_LingXing_Click(t As ToolStripMenuItem, e As EventArgs)
        Dim Line As ClassLine = Lines(CType(t.OwnerItem.OwnerItem.OwnerItem.ToolTipText, Integer))
        Dim owner = CType(t.OwnerItem, ToolStripMenuItem)
        For Each item In owner.DropDownItems
            item.Enabled = True
        Next
        t.Enabled = False
        Line.DataPoint_Type = 2

        If Line.IsShowDataPoint Then
            If IsShowLabel Then
                DrawLabel()
            End If
            AllCall()
            If IsSelectArea Then
                DrawSelect()
            End If
            UpData()
        End If
    End Sub

    Private Sub DataPoint_ShangSanJiao_Click(t As ToolStripMenuItem, e As EventArgs)
        Dim Line As ClassLine = Lines(CType(t.OwnerItem.OwnerItem.OwnerItem.ToolTipText, Integer))
        Dim owner = CType(t.OwnerItem, ToolStripMenuItem)
        For Each item In owner.DropDownItems
            item.Enabled = True
        Next
        t.Enabled = False
        Line.DataPoint_Type = 3

        If Line.IsShowDataPoint Then
            If IsShowLabel Then
                DrawLabel()
            End If
            AllCall()
            If IsSelectArea Then
                DrawSelect()
            End If
            UpData()
        End If
    End Sub

    Private Sub DataPoint_XiaSanJiao_Click(t As ToolStripMenuItem, e As EventArgs)
        Dim Line As ClassLine = Lines(CType(t.OwnerItem.OwnerItem.OwnerItem.ToolTipText, Integer))
        Dim owner = CType(t.OwnerItem, ToolStripMenuItem)
        For Each item In owner.DropDownItems
            item.Enabled = True
        Next
        t.Enabled = False
        Line.DataPoint_Type = 4

        If Line.IsShowDataPoint Then
            If IsShowLabel Then
                DrawLabel()
            End If
            AllCall()
            If IsSelectArea Then
                DrawSelect()
            End If
            UpData()
        End If
    End Sub

    ''' <summary>
    ''' One colour is written to both the marker outline pen and the fill brush. Cancelling the
    ''' dialog leaves both unchanged.
    ''' </summary>
    Private Sub DataPoint_Color_Click(t As ToolStripMenuItem, e As EventArgs)
        Dim Line As ClassLine = Lines(CType(t.OwnerItem.OwnerItem.ToolTipText, Integer))
        Dim D As ColorDialog = New ColorDialog()
        D.Color = Line.DataPoint_Pen.Color
        If D.ShowDialog() <> DialogResult.OK Then
            Return
        End If
        Line.DataPoint_Pen.Color = D.Color
        Line.DataPoint_FillColor.Color = D.Color

        If Line.IsShowDataPoint Then
            If IsShowLabel Then
                DrawLabel()
            End If
            AllCall()
            If IsSelectArea Then
                DrawSelect()
            End If
            UpData()
        End If
    End Sub


    Private Sub DataPoint_Size_Click(t As ToolStripMenuItem, e As EventArgs)
        Dim Line As ClassLine = Lines(CType(t.OwnerItem.OwnerItem.ToolTipText, Integer))
        Dim Size As Integer
        ' Text that does not parse, a size outside 2 to 100, or the current size all return
        ' without a repaint.
        If Integer.TryParse(FunCall.Invoke("输入特征尺寸[2,100]", "尺寸", Line.DataPoint_Size.ToString), Size) Then
            If Size < 2 Or Size > 100 Then
                Return
            End If

            If Size = Line.DataPoint_Size Then
                Return
            End If
            Line.DataPoint_Size = Size

            If Line.IsShowDataPoint Then
                If IsShowLabel Then
                    DrawLabel()
                End If
                AllCall()
                If IsSelectArea Then
                    DrawSelect()
                End If
                UpData()
            End If


        End If
    End Sub


    ''' <summary>
    ''' Toggles marker visibility. The caption then names the action of the next click. A repaint is
    ''' always done, since hiding markers also changes the picture.
    ''' </summary>
    Private Sub DataPoint_IsShow_Click(t As ToolStripMenuItem, e As EventArgs)

        Dim Line As ClassLine = Lines(CType(t.OwnerItem.OwnerItem.ToolTipText, Integer))
        Line.IsShowDataPoint = Not Line.IsShowDataPoint

        If Line.IsShowDataPoint Then
            t.Text = "隐藏"
        Else
            t.Text = "显示"
        End If

        If IsShowLabel Then
            DrawLabel()
        End If
        AllCall()
        If IsSelectArea Then
            DrawSelect()
        End If
        UpData()

    End Sub

    ''' <summary>
    ''' Toggles isDrawCurve and swaps the enabled state of the owner's first two items, so whichever
    ''' of the pair matches the current mode stays disabled. CObj makes the DropDownItems access
    ''' late-bound.
    ''' </summary>
    Private Sub style_Click(t As ToolStripMenuItem, e As EventArgs)

        Dim Line As ClassLine = Lines(CType(t.OwnerItem.OwnerItem.ToolTipText, Integer))
        Line.isDrawCurve = Not Line.isDrawCurve

        With CObj(t.OwnerItem)
            .DropDownItems.Item(1).Enabled = Not .DropDownItems.Item(1).Enabled
            .DropDownItems.Item(0).Enabled = Not .DropDownItems.Item(0).Enabled
        End With


        ' Not forced, so nothing is repainted when neither the line nor the markers are visible.
        updateDraw(Line)
    End Sub


    ''' <summary>
    ''' Line00 to Line4 pass style codes 128 and 0 to 4 to LineCall, after GridCall2 is given the
    ''' clicked item and its owner menu.
    ''' </summary>
    Private Sub Line00_Click(t As ToolStripMenuItem, e As EventArgs)
        Dim Line As ClassLine = Lines(CType(t.OwnerItem.OwnerItem.ToolTipText, Integer))
        Dim owner As ToolStripMenuItem = t.OwnerItem

        GridCall2(t, owner)
        LineCall(Line, 128)

    End Sub

    Private Sub Line0_Click(t As ToolStripMenuItem, e As EventArgs)
        Dim Line As ClassLine = Lines(CType(t.OwnerItem.OwnerItem.ToolTipText, Integer))
        Dim owner As ToolStripMenuItem = t.OwnerItem

        GridCall2(t, owner)
        LineCall(Line, 0)
    End Sub

    Private Sub Line1_Click(t As ToolStripMenuItem, e As EventArgs)
        Dim Line As ClassLine = Lines(CType(t.OwnerItem.OwnerItem.ToolTipText, Integer))
        Dim owner As ToolStripMenuItem = t.OwnerItem

        GridCall2(t, owner)
        LineCall(Line, 1)
    End Sub

    Private Sub Line2_Click(t As ToolStripMenuItem, e As EventArgs)
        Dim Line As ClassLine = Lines(CType(t.OwnerItem.OwnerItem.ToolTipText, Integer))
        Dim owner As ToolStripMenuItem = t.OwnerItem

        GridCall2(t, owner)
        LineCall(Line, 2)

    End Sub

    Private Sub Line3_Click(t As ToolStripMenuItem, e As EventArgs)
        Dim Line As ClassLine = Lines(CType(t.OwnerItem.OwnerItem.ToolTipText, Integer))
        Dim owner As ToolStripMenuItem = t.OwnerItem

        GridCall2(t, owner)
        LineCall(Line, 3)
    End Sub

    Private Sub Line4_Click(t As ToolStripMenuItem, e As EventArgs)
        Dim Line As ClassLine = Lines(CType(t.OwnerItem.OwnerItem.ToolTipText, Integer))
        Dim owner As ToolStripMenuItem = t.OwnerItem

        GridCall2(t, owner)
        LineCall(Line, 4)
    End Sub


    ''' <summary>
    ''' Toggles line visibility without changing the pen style. Unlike the marker handlers, it
    ''' always calls DrawLabel, after the curves and selection are drawn.
    ''' </summary>
    Private Sub Hide_Click(t As ToolStripMenuItem, e As EventArgs)
        Dim Line As ClassLine = Lines(CType(t.OwnerItem.ToolTipText, Integer))
        Line.IsShowLine = Not Line.IsShowLine

        If Line.IsShowLine Then
            t.Text = "隐藏"
        Else
            t.Text = "显示"
        End If


        AllCall()
        If IsSelectArea Then
            DrawSelect()
        End If
        DrawLabel()
        UpData()
    End Sub

    Private Sub LineWidth_Click(t As ToolStripMenuItem, e As EventArgs)
        Dim Line As ClassLine = Lines(CType(t.OwnerItem.ToolTipText, Integer))
        Dim Width As Integer
        ' Width must parse and fall within 1 to 40. An equal width returns early to avoid a
        ' repaint.
        If Integer.TryParse(FunCall.Invoke("设置曲线线宽[1-40]", "线宽", Line.Pen.Width().ToString()), Width) Then
            If Width <= 0 Or Width >= 41 Then
                Return
            End If
            If Width = Line.Pen.Width Then
                Return
            End If

            Line.Pen.Width = Width

            updateDraw(Line)
        End If

    End Sub


    Private Sub updateDraw(ByRef p As ClassLine, Optional force As Boolean = False)
        ' When neither the line nor the markers are visible, nothing of this curve is on screen,
        ' so the redraw is skipped unless it is forced.
        If force Or p.IsShowLine Or p.IsShowDataPoint Then
            If IsShowLabel Then
                DrawLabel()
            End If
            AllCall()
            If IsSelectArea Then
                DrawSelect()
            End If
            UpData()
        End If
    End Sub

    Private Sub Color_Click(t As ToolStripMenuItem, e As EventArgs)
        Dim Line As ClassLine = Lines(CType(t.OwnerItem.ToolTipText, Integer))
        Dim D As ColorDialog = New ColorDialog()
        D.Color = Line.Pen.Color
        If D.ShowDialog() <> DialogResult.OK Then
            Return
        End If
        Line.Pen.Color = D.Color
        updateDraw(Line)


    End Sub

    ''' <summary>
    ''' Writes the curve as two text lines, "x = [..];" and "y = [..];", with comma-separated
    ''' values. The code reads x(0) and y(0) before its loops, so the curve needs at least one x and
    ''' one y value.
    ''' </summary>
    Private Sub ExportLine_Click(t As ToolStripMenuItem, e As EventArgs)
        Dim Line As ClassLine = Lines(CType(t.OwnerItem.ToolTipText, Integer))

        Dim SaveDlg As SaveFileDialog = New SaveFileDialog()

        SaveDlg.Filter = "*.txt|*.txt"

        If Line.Name <> "" Then
            SaveDlg.FileName = Line.Name
        Else
            ' With no curve name, the default file name is built from the current time fields,
            ' unpadded, joined by underscores, such as year_month_day_hour_minute_second.
            SaveDlg.FileName = Now.Year.ToString + "_" + Now.Month.ToString + "_" + Now.Day.ToString + "_" + Now.Hour.ToString + "_" + Now.Minute.ToString + "_" + Now.Second.ToString
        End If


        If SaveDlg.ShowDialog() <> DialogResult.OK Then Return

        ' time is a Byte counter shared by both loops. The writer is flushed every 255 values and
        ' the counter reset, so it never passes the Byte maximum of 255.
        Dim time As Byte = 0
        Dim len As Integer = Line.x.Length - 1
        Dim fs As System.IO.FileStream = New System.IO.FileStream(SaveDlg.FileName, System.IO.FileMode.Create)
        Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(fs)
        Try

        Dim i As Integer
        sw.Write("x = [" + Line.x(0).ToString)
        For i = 1 To len

            sw.Write(",")
            sw.Write(Line.x(i).ToString)
            time += 1

            If time = 255 Then
                sw.Flush()
                time = 0
            End If
        Next
        sw.WriteLine("];")

        len = Line.y.Length - 1
        sw.Write("y = [" + Line.y(0).ToString)
        For i = 1 To len
            sw.Write(",")
            sw.Write(Line.y(i).ToString)
            time += 1

            If time = 255 Then
                sw.Flush()
                time = 0
            End If
        Next
        sw.WriteLine("];")

        Finally
            ' The Finally block closes the writer and stream even if a write throws. The success
            ' prompt is reached only when the writing completed.
            sw.Close()
            fs.Close()
        End Try

        If MessageBox.Show("导出成功,是否打开导出文件所在目录?", "成功", MessageBoxButtons.YesNo) = DialogResult.Yes Then
            GotoFileAndSelectFile(SaveDlg.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Renames a curve from the trimmed string returned by FunCall.Invoke. An unchanged name
    ''' returns early. Otherwise the curve's own menu caption, Line.Name, and every other menu entry
    ''' carrying the same tooltip key are updated.
    ''' </summary>
    Private Sub Name_Click(t As ToolStripMenuItem, e As EventArgs)
        Dim Line As ClassLine = Lines(CType(t.OwnerItem.ToolTipText, Integer))
        Dim Name As String = FunCall.Invoke("设置曲线名称", "名称", Line.Name)
        Name = Trim(Name)
        If Name = Line.Name Then
            Return
        End If
        t.OwnerItem.Text = Name
        Line.Name = Name

        '修改Index3
        Name = t.OwnerItem.ToolTipText
        For Each t3 As ToolStripMenuItem In 曲线ToolStripMenuItem.DropDownItems
            If t3.ToolTipText <> Name Then
                ' In every other curve's menu, item 8's item 11 (匹配) lists the curves by the
                ' same key. The curve's own menu is skipped.
                For Each t4 As ToolStripMenuItem In CType(CType(t3.DropDownItems(8), ToolStripMenuItem).DropDownItems(11), ToolStripMenuItem).DropDownItems
                    If t4.ToolTipText = Name Then
                        t4.Text = Line.Name
                        Exit For
                    End If
                Next
            End If
        Next

        '修改Index4
        For Each t3 As ToolStripMenuItem In ToolStripMenuItem13.DropDownItems
            If t3.ToolTipText = Name Then
                t3.Text = Line.Name
                Exit For
            End If
        Next

        '修改Index5
        For Each t3 As ToolStripMenuItem In ToolStripMenuItem12.DropDownItems
            If t3.ToolTipText = Name Then
                t3.Text = Line.Name
                Exit For
            End If
        Next


        ' Only the labels are repainted, and only when they are shown.
        If IsShowLabel Then
            DrawLabel()
            UpData()
        End If
    End Sub



End Class
