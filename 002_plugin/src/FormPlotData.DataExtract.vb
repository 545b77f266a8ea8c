' Turns a coloured curve in a bitmap into a table of pixel points, and exports that table. It
' works through handlers of a partial form. Three bitmaps are kept as layers: BitTemp3 holds the
' loaded image, BitTemp2 is that image plus the curve drawn from the ListView table, and BitTemp
' is BitTemp2 plus overlays and is what PictureBox_obj shows. Each redraw copies the layer below
' and replaces the displayed image. Extraction matches pixels against the colour in Label_Color by
' weighted brightness, hue and saturation, finds a start with TrackingCurve_Call, then walks right
' column by column, recentring each hit with FindColor, and fills the table that export and
' drawing read. Export writes raw pixels, y-flipped pixels or values calibrated from two reference
' points, either as text or through FormNumber's Excel saver.
Imports TalteVio
Partial Public Class FormPlotData
    Inherits Form

#Region "菜单-数据"
    ''' <summary>
    ''' Clears every row. The reset handler is called as well, but only when the table is the chosen
    ''' point source (RadioButton_SelectID) and its curve is being drawn.
    ''' </summary>
    Private Sub 清空ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 清空ToolStripMenuItem.Click
        '清空数据
        Me.ListView_data.Items.Clear()
        If Me.RadioButton_SelectID.Checked And CheckBox_Draw.Checked Then
            '如果已经存在表格数据的绘制
            重置ToolStripMenuItem1_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds BitTemp2 from the clean BitTemp3, draws the table's points as one connected path,
    ''' optionally marks each point, and shows a copy of the result as BitTemp. Starting from
    ''' BitTemp3 each time is what keeps earlier curves from piling up.
    ''' </summary>
    Private Sub 绘制曲线ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 绘制ToolStripMenuItem.Click
        '假如先前执行过
        Me.BitTemp2.Dispose()
        Me.BitTemp2 = New Bitmap(Me.BitTemp3)
        Dim g As Graphics = Graphics.FromImage(Me.BitTemp2)

        SetHQForGraph(g)
        ' n is the last row index. An empty table gives -1, so ps is a zero-length array and
        ' nothing below draws.
        Dim n As Integer = Me.ListView_data.Items.Count - 1
        Dim ps(n) As Point
        ' Connecting needs at least two rows. With a single row (n = 0) no line is drawn, but the
        ' point marker below still is.
        If n > 0 Then
            Do While n >= 0
                ' Column 1 holds the pixel x and column 2 the pixel y. Non-numeric cell text makes
                ' CInt throw.
                ps(n).X = CInt(ListView_data.Items.Item(n).SubItems(1).Text)
                ps(n).Y = CInt(ListView_data.Items.Item(n).SubItems(2).Text)
                n = n - 1
            Loop
            ' DrawCurve (a spline through the points) is used when the menu caption reads 折线 or
            ' there are more than 3000 points; otherwise straight segments are drawn with
            ' DrawLines.
            If 折线ToolStripMenuItem.Text = "折线" Or ps.Length > 3000 Then
                g.DrawCurve(PenDraw, ps)
            Else
                g.DrawLines(PenDraw, ps)
            End If

        End If
        If IsShowPoint Then
            n = ps.Length - 1
            ' ss1 is the marker diameter, and each ellipse is centred on its point. For example,
            ' PointSize 3 at (10,20) fills a 6 by 6 box starting at (7,17).
            Dim ss1 As Integer = Me.PointSize + Me.PointSize
            Do While n >= 0
                With ps(n)
                    g.FillEllipse(Me.PointBrush, .X - Me.PointSize, .Y - Me.PointSize, ss1, ss1)
                End With
                n = n - 1
            Loop
        End If

        ' The displayed image is a separate copy, so overlays drawn later on BitTemp leave
        ' BitTemp2 untouched.
        Me.BitTemp.Dispose()
        Me.BitTemp = New Bitmap(Me.BitTemp2)
        Me.PictureBox_obj.Image.Dispose()
        GC.Collect()

        Me.PictureBox_obj.Image = Me.BitTemp
    End Sub

    ''' <summary>
    ''' Steps the x position by NumericUpDown_x_Int. In eyedropper mode it marks the picked point,
    ''' in mouse mode it moves the crosshair, and otherwise it shifts the x of the selected table
    ''' row.
    ''' </summary>
    Private Sub Button_x_Click(sender As Object, e As EventArgs) Handles Button_x.Click
        If Me.MouseShow = MouseShowEnum.Eyedropper Then
            '拾取颜色
            DrawPointS(Me.NumericUpDown_x3.Value + Me.NumericUpDown_x_Int.Value, Me.NumericUpDown_y3.Value)
        ElseIf Me.RadioButton_Mouse.Checked Then
label_mouse:
            ' Example: x3 = 100 with a step of -5 gives x = 95. The sum is clamped to
            ' 0..x3.Maximum before DrawLine checks it against the picture size.
            Dim x As Integer = CInt(Me.NumericUpDown_x_Int.Value + Me.NumericUpDown_x3.Value)
            Dim y As Integer = CInt(Me.NumericUpDown_y3.Value)
            x = CInt(Math.Max(0D, Math.Min(x, Me.NumericUpDown_x3.Maximum)))
            y = CInt(Math.Max(0D, Math.Min(y, Me.NumericUpDown_y3.Maximum)))
            ' The control is written back only when DrawLine accepted the position, so a rejected
            ' step leaves the value as it was.
            If DrawLine(x, y) Then
                Me.NumericUpDown_x3.Value = x
            End If
        Else
            ' With no row selected, the handler switches to mouse mode and runs that branch
            ' instead, so the click still moves the crosshair.
            If ListView_data.SelectedItems.Count = 0 Then
                Me.RadioButton_SelectID.Checked = False
                Me.RadioButton_Mouse.Checked = True
                GoTo label_mouse
            End If
            ' The step is added to the stored pixel x of the first selected row. The cell is
            ' rewritten only if DrawLine succeeds.
            Dim x As Integer = CInt(CInt(ListView_data.SelectedItems.Item(0).SubItems(1).Text) + Me.NumericUpDown_x_Int.Value)
            Dim y As Integer = CInt(ListView_data.SelectedItems.Item(0).SubItems(2).Text)
            If DrawLine(x, y) Then
                ListView_data.SelectedItems.Item(0).SubItems(1).Text = x.ToString
            End If
            ListView_data.Focus()
        End If
    End Sub

    '在图中x,y处绘制2个十字的辅助线
    Private Function DrawLine(ByRef x As Integer, ByRef y As Integer) As Boolean
        ' Both coordinates must lie within 0..Width and 0..Height of the picture box, inclusive.
        ' Otherwise a message is shown and False is returned without redrawing; x and y are never
        ' modified despite being ByRef.
        If x > Me.PictureBox_obj.Width Then
            MessageBox.Show("x坐标值大于图片的宽度了")
            Return False
        End If
        If x < 0 Then
            MessageBox.Show("x坐标值小于0了")
            Return False
        End If

        If y > Me.PictureBox_obj.Height Then
            MessageBox.Show("y坐标值大于图片的高度了")
            Return False
        End If
        If y < 0 Then
            MessageBox.Show("y坐标值小于0了")
            Return False
        End If

        ' When the table's curve is shown, it is redrawn first so the crosshair is laid over a
        ' freshly built BitTemp2.
        If Me.CheckBox_Draw.Enabled And Me.CheckBox_Draw.Checked Then
            '如果已经存在表格数据的绘制
            绘制曲线ToolStripMenuItem_Click(Nothing, Nothing)
        End If
        ' The crosshair goes onto a new copy of BitTemp2, so the previous crosshair disappears.
        Me.BitTemp.Dispose()
        Me.BitTemp = New Bitmap(Me.BitTemp2)

        Dim g As Graphics = Graphics.FromImage(Me.BitTemp)
        SetHQForGraph(g)
        ' One horizontal line spans the full width at row y and one vertical line the full height
        ' at column x.
        g.DrawLine(Draw10Pen, 0, y, Me.PictureBox_obj.Width, y)
        g.DrawLine(Draw10Pen, x, 0, x, Me.PictureBox_obj.Height)
        DrawSearch(g)
        Me.PictureBox_obj.Image.Dispose()
        GC.Collect()
        Me.PictureBox_obj.Image = Me.BitTemp

        Return True
    End Function

    ''' <summary>
    ''' Mirrors Button_x_Click for y, using NumericUpDown_y_int. In the mouse branch the sum goes
    ''' straight to DrawLine, which does the range check.
    ''' </summary>
    Private Sub Button_y_Click(sender As Object, e As EventArgs) Handles Button_y.Click
        If Me.MouseShow = MouseShowEnum.Eyedropper Then
            '拾取颜色
            DrawPointS(Me.NumericUpDown_x3.Value, Me.NumericUpDown_y3.Value + Me.NumericUpDown_y_int.Value)
        ElseIf Me.RadioButton_Mouse.Checked Then
label_mouse:
            Dim x As Integer = CInt(Me.NumericUpDown_x3.Value)
            Dim y As Integer = CInt(Me.NumericUpDown_y3.Value + Me.NumericUpDown_y_int.Value)

            If DrawLine(x, y) Then
                Me.NumericUpDown_y3.Value = y
            End If
        Else
            If ListView_data.SelectedItems.Count = 0 Then
                Me.RadioButton_SelectID.Checked = False
                Me.RadioButton_Mouse.Checked = True
                GoTo label_mouse
            End If
            Dim x As Integer = ListView_data.SelectedItems.Item(0).SubItems(1).Text
            Dim y As Integer = CInt(CInt(ListView_data.SelectedItems.Item(0).SubItems(2).Text) + Me.NumericUpDown_y_int.Value)
            If DrawLine(x, y) Then
                ListView_data.SelectedItems.Item(0).SubItems(2).Text = y.ToString
            End If
            ListView_data.Focus()
        End If
    End Sub

    Private Sub 像素值ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 像素值ToolStripMenuItem.Click
        '导出表格数据的像素值
        Call ExportData(0)
    End Sub
    '将数据导出到文件，Type_: 0 为像素值,可以导出到 .txt, .xls  1： 原点像素值  3： 实际坐标值
    Private Sub ExportData(ByVal Type_ As Integer)

        ' s gathers the x values and s2 the y values as comma-separated text for the text output.
        Dim s As String = ""
        Dim s2 As String = ""

        Dim d As New SaveFileDialog
        d.Filter = "*.txt|*.txt|*.xls|*.xls"
        d.FileName = "ExportData_" & GetTimeString()
        ' Nothing is written if the dialog is cancelled. The calibration inputs are checked only
        ' after a file name was chosen.
        If d.ShowDialog = DialogResult.OK Then
            Dim bb As ListViewItem
            Dim x0, y0, x1, y1, xValue, yValue As Double


            ' Only type 3 maps pixels to real values. It uses reference point 1 (pixel
            ' NumericUpDown_x1/y1, value TextBox_x1/y1) and point 2 (pixel NumericUpDown_x2/y2,
            ' value TextBox_x2/y2).
            If Type_ = 3 Then
                '需要进行坐标转换
                x0 = Me.NumericUpDown_x2.Value - Me.NumericUpDown_x1.Value
                y0 = Me.NumericUpDown_y2.Value - Me.NumericUpDown_y1.Value
                ' Equal pixel positions would make the slope below divide by zero, so the export
                ' stops with a message.
                If x0 = 0 Or y0 = 0 Then
                    MessageBox.Show("参照点1、2的x或者y像素坐标值不能一致.")
                    Return
                End If
                ' CDbl throws on non-numeric text, and that aborts the export with a message.
                Try
                    xValue = CDbl(Me.TextBox_x1.Text)
                    yValue = CDbl(Me.TextBox_y1.Text)
                    x1 = CDbl(Me.TextBox_x2.Text)
                    y1 = CDbl(Me.TextBox_y2.Text)
                Catch ex As Exception
                    MessageBox.Show("参照点1、2的x或者y的实值存在错误.")
                    Return
                End Try
                '设x.t1 = x.v1 + (x.t - x.p1) * k1
                'y.t1 = y.v1 + (y.t - y.p1) * k2
                x0 = (x1 - xValue) / x0
                x1 = xValue - Me.NumericUpDown_x1.Value * x0
                ' y has its own pair. If the reference with the larger pixel row has the smaller
                ' value, the y slope is negative.
                y0 = (y1 - yValue) / y0
                y1 = yValue - Me.NumericUpDown_y1.Value * y0
            End If

            ' The format follows the chosen file name, compared in lower case. Any name not ending
            ' in .xls is written as text.
            If d.FileName.ToLower.EndsWith(".xls") Then
                '设置导出xls的功能
                Dim m1 As New Matrix()

                ' m1 gets one row per table entry and two columns, x and y. An empty table gives n
                ' = -1 and a zero-row array.
                Dim n As Integer = ListView_data.Items.Count - 1
                m1.m = n + 1
                m1.K1 = New Double(n, 1) {}
                Dim ii As Integer = 0

                If Type_ = 0 Then
                    For Each bb In Me.ListView_data.Items
                        m1.K1(ii, 0) = CDbl(bb.SubItems(1).Text)
                        m1.K1(ii, 1) = CDbl(bb.SubItems(2).Text)
                        ii += 1
                    Next
                ElseIf Type_ = 1 Then
                    For Each bb In Me.ListView_data.Items
                        m1.K1(ii, 0) = CDbl(bb.SubItems(1).Text)
                        ' Type 1 flips y against the bitmap height so values grow upward. For
                        ' example, height 400 and row 30 give 370.
                        m1.K1(ii, 1) = BitTemp.Height - CInt(bb.SubItems(2).Text)
                        ii += 1
                    Next
                Else
                    ' This branch serves every type other than 0 and 1, so the calibration
                    ' variables set above are used.
                    For Each bb In Me.ListView_data.Items
                        '进行坐标转换
                        xValue = CDbl(bb.SubItems(1).Text)
                        yValue = CDbl(bb.SubItems(2).Text)
                        xValue = x0 * xValue + x1
                        yValue = y0 * yValue + y1

                        m1.K1(ii, 0) = xValue
                        m1.K1(ii, 1) = yValue
                        ii += 1
                    Next
                End If

                m1.Name = "x,y"
                ' The matrix joins FormNumber.Math1 only for the save call. Its index ii1 is
                ' passed in i2, and the array is shrunk back afterwards so Math1 ends with its
                ' original length.
                Dim ii1 As Integer = FormNumber.Math1.Length
                ReDim Preserve FormNumber.Math1(ii1)
                FormNumber.Math1(ii1) = m1

                Dim i2() As Integer = New Integer(0) {}
                Dim i3() As Integer = New Integer(0) {}
                ' i3 is set to Nothing and passed for both remaining arguments.
                i3 = Nothing
                i2(0) = ii1

                FormNumber.SaveAsExcelFile(d.FileName, i2, i3, i3)
                ReDim Preserve FormNumber.Math1(ii1 - 1)
                Return
            End If
            ' The text branch builds the same three variants as the Excel branch, but as number
            ' lists.
            If Type_ = 0 Then
                '第三列表示原始的x、y坐标
                For Each bb In Me.ListView_data.Items
                    s = s & bb.SubItems(1).Text & ","
                    s2 = s2 & bb.SubItems(2).Text & ","
                Next
            ElseIf Type_ = 1 Then
                'y轴相反，即刚果分布在第四象
                For Each bb In Me.ListView_data.Items
                    s = s & bb.SubItems(1).Text & ","
                    s2 = s2 & (BitTemp.Height - CInt(bb.SubItems(2).Text)).ToString & ","
                Next
            Else
                For Each bb In Me.ListView_data.Items
                    '进行坐标转换
                    xValue = CDbl(bb.SubItems(1).Text)
                    yValue = CDbl(bb.SubItems(2).Text)
                    xValue = x0 * xValue + x1
                    yValue = y0 * yValue + y1
                    s = s & xValue.ToString & ","
                    s2 = s2 & yValue.ToString & ","
                Next
            End If

            ' Removes the trailing comma. With an empty table s stays empty and the brackets are
            ' written with nothing inside.
            If s.Length > 0 Then
                s = Mid(s, 1, s.Length - 1)
                s2 = Mid(s2, 1, s2.Length - 1)
            End If
            ' The result is two lines. For example, rows (10,20) and (11,22) give x = [ 10,11 ];
            ' and y = [ 20,22 ];.
            s = "x = [ " & s & " ];"
            s2 = "y = [ " & s2 & " ];"
            s = s & vbCrLf & s2
            ' Append is False, so an existing file is overwritten.
            My.Computer.FileSystem.WriteAllText(d.FileName, s, False)

        End If
    End Sub
    Private Sub 参照值ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 参照值ToolStripMenuItem.Click
        '导出表格数据的实际坐标值
        Call ExportData(3)
    End Sub
#End Region

    ''' <summary>
    ''' Stores the current NumericUpDown_x3/y3 position as one corner of the region the extraction
    ''' scans.
    ''' </summary>
    Private Sub 起点ToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Color_x = Me.NumericUpDown_x3.Value
        Color_y = Me.NumericUpDown_y3.Value
    End Sub

    ''' <summary>
    ''' Stores the opposite corner. The corners may be given in any order, because extraction sorts
    ''' them.
    ''' </summary>
    Private Sub 终点ToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Color_x2 = Me.NumericUpDown_x3.Value
        Color_y2 = Me.NumericUpDown_y3.Value
    End Sub

    ''' <summary>
    ''' -1 in Color_x or Color_x2 makes extraction fall back to the image's top-left or bottom-right
    ''' corner. Only the x fields are tested, so the y fields are left alone.
    ''' </summary>
    Private Sub 重置ToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Color_x = -1
        Color_x2 = -1
    End Sub

    Private Sub 颜色拾取ToolStripMenuItem_Click(sender As Object, e As EventArgs)

        ' Toggles eyedropper mode. Leaving it sets MouseShow to 0 and re-enables the step buttons.
        ' Entering it first ends rectangle mode through its own toolbar handler and disables those
        ' buttons.
        If Me.MouseShow = MouseShowEnum.Eyedropper Then
            Me.MouseShow = 0
            Me.Button_x.Enabled = True
            Me.Button_y.Enabled = True
        Else
            If Me.MouseShow = MouseShowEnum.Rect Then
                ToolStripButton_rect_Click(Nothing, Nothing)
            End If

            Me.MouseShow = MouseShowEnum.Eyedropper
            Me.Button_x.Enabled = False
            Me.Button_y.Enabled = False
        End If

        ' In both cases the shown image is rebuilt from BitTemp2, which drops any overlay drawn on
        ' BitTemp.
        Me.BitTemp.Dispose()
        Me.BitTemp = New Bitmap(Me.BitTemp2)
        GC.Collect()
        Me.PictureBox_obj.Image = Me.BitTemp
    End Sub

    ''' <summary>
    ''' Extracts the curve whose colour matches Label_Color from BitTemp2 into the table. The
    ''' weights are normalised for this run and restored at the end, but the default corners written
    ''' below remain in the fields afterwards.
    ''' </summary>
    Private Sub 获取ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 获取ToolStripMenuItem.Click
        ' A fresh copy of BitTemp2 is shown so that no crosshair or overlay stays on screen during
        ' the scan.
        Me.PictureBox_obj.Image.Dispose()
        GC.Collect()
        Me.BitTemp = New Bitmap(Me.BitTemp2)
        Me.PictureBox_obj.Image = Me.BitTemp

        ' The weights are saved under each other's names but restored crosswise at the end, so
        ' each weight gets back its own original value.
        Dim Saturation_Weight0 As Double = Me.Hue_Weight
        Dim Hue_Weight0 As Double = Me.Saturation_Weight
        Dim Brightness_Weight0 As Double = Me.Brightness_Weight

        ' Normalises the non-zero weights to sum to 1 and leaves zero weights at zero; if all are
        ' zero, each gets a third. Example: hue 0.2, saturation 0, brightness 0.6 become hue 0.2 /
        ' 0.8 = 0.25 and brightness 0.75.
        If Me.Hue_Weight = 0.0! Then
            If Me.Saturation_Weight = 0.0! Then
                If Me.Brightness_Weight = 0.0! Then
                    Me.Brightness_Weight = 0.33333334!
                    Me.Saturation_Weight = 0.33333334!
                    Me.Hue_Weight = 0.33333334!
                Else
                    Me.Brightness_Weight = 1.0!
                End If
            Else
                If Me.Brightness_Weight = 0.0! Then
                    Me.Saturation_Weight = 1.0!
                Else
                    ' Hue is zero here. Brightness becomes B / (S + B) and saturation the
                    ' remainder; for example, S = 1 and B = 3 give brightness 0.75 and saturation
                    ' 0.25.
                    Me.Saturation_Weight += Brightness_Weight
                    Me.Brightness_Weight /= Saturation_Weight
                    Me.Saturation_Weight = 1.0! - Brightness_Weight
                End If
            End If
        Else
            If Me.Saturation_Weight = 0.0! Then
                If Me.Brightness_Weight = 0.0! Then
                    Me.Hue_Weight = 1.0!
                Else
                    Me.Hue_Weight /= Hue_Weight + Brightness_Weight
                    Me.Brightness_Weight = 1 - Hue_Weight
                End If
            Else
                If Me.Brightness_Weight = 0.0! Then
                    Me.Hue_Weight /= Hue_Weight + Saturation_Weight
                    Me.Saturation_Weight = 1.0! - Hue_Weight
                Else
                    ' All three are non-zero. The total is built in Saturation_Weight, hue and
                    ' brightness are divided by it, and saturation takes what is left of 1.
                    Me.Saturation_Weight += Brightness_Weight + Hue_Weight
                    Me.Hue_Weight /= Saturation_Weight
                    Me.Brightness_Weight /= Saturation_Weight
                    Me.Saturation_Weight = 1.0! - Brightness_Weight - Hue_Weight
                End If
            End If
        End If
        ' Only the hue weight is scaled down. Hue differences are in degrees, up to 180 after
        ' wrapping, while GetBrightness and GetSaturation return values from 0 to 1.
        Me.Hue_Weight *= 0.00030461741978
        Try
            '-------------------正式获取处理
            Dim i As Integer
            Dim j As Integer
            Dim m As Integer
            Dim n As Integer
            Dim top As Integer
            Dim bottom As Integer
            Dim top2 As Integer
            Dim bottom2 As Integer
            Dim h As Integer
            Dim k As Integer
            Dim p As Integer
            Dim mid_ns As Integer
            Dim points(,) As Integer
            Dim TempColor As Color
            Dim TempBrightness As Single
            Dim TempHue As Single
            Dim TempSaturation As Single
            Dim ln1 As ListViewItem

            ' -1 means the corner was never set, so the region defaults to the whole of BitTemp2.
            ' These defaults are written into the fields and persist.
            If Me.Color_x = -1 Then
                Me.Color_x = 0
                Me.Color_y = 0
            End If

            If Me.Color_x2 = -1 Then
                Me.Color_x2 = Me.BitTemp2.Width
                Me.Color_y2 = Me.BitTemp2.Height
            End If
            ' The corners are swapped into order so that Color_x ≤ Color_x2 and Color_y ≤
            ' Color_y2.
            If Me.Color_x > Me.Color_x2 Then
                i = Me.Color_x
                Me.Color_x = Me.Color_x2
                Me.Color_x2 = i
            End If
            If Me.Color_y > Me.Color_y2 Then
                i = Me.Color_y
                Me.Color_y = Me.Color_y2
                Me.Color_y2 = i
            End If
            ' mid_ns is the region's middle row. It breaks the tie when the first step finds
            ' candidates on both sides.
            mid_ns = (Me.Color_y + Me.Color_y2) \ 2
            ' Value_Inter must be non-zero here, because 0 makes the integer division throw, which
            ' the Catch reports as a failure. m is then reset to 0, so the first growth happens at
            ' n = 1. Only the last dimension can grow with ReDim Preserve, which is why points is
            ' indexed (coordinate, point).
            m = (Me.Color_x2 - Me.Color_x) \ Me.Value_Inter
            ReDim points(1, m)
            m = 0

            '拾取当前颜色盒里面的颜色值
            TempColor = Me.Label_Color.BackColor
            TempBrightness = TempColor.GetBrightness()
            TempHue = TempColor.GetHue
            TempSaturation = TempColor.GetSaturation()

            ' The search point (Search_X, Search_Y) is used only when SearchApplay is set and
            ' Search_X lies inside the region. A Search_Y outside the region falls back to the
            ' middle row. Otherwise the scan starts at the left edge on the middle row.
            If Me.Search_X = -1 Or Me.Search_X < Me.Color_x Or Me.Search_X > Me.Color_x2 Or Me.SearchApplay = False Then
                i = Me.Color_x
                j = (Me.Color_y + Me.Color_y2) \ 2
            Else
                i = Me.Search_X
                If Me.Search_Y > Me.Color_y2 Or Me.Search_Y < Me.Color_y Then
                    j = (Me.Color_y + Me.Color_y2) \ 2
                Else
                    j = Me.Search_Y
                End If
            End If
            ' n is the index of the last stored point; -1 means none has been stored yet.
            n = -1
            ' TrackingCurve_Call moves (i, j) onto the first matching pixel at or to the right of
            ' column i. It runs again only after a repeated point has advanced i.
            Do While i < Me.Color_x2

                '先确定一个点
                If TrackingCurve_Call(i, j, Me.Color_x2, Me.Color_y2, Me.Color_y, TempBrightness, TempHue, TempSaturation) = False Then
                    '一个符合的都没有
                    Exit Do
                End If
                ' Each pass recentres j on the stroke with FindColor and stores the point unless
                ' it repeats the previous one. It then searches the following columns for the next
                ' hit, which comes back in at label.
                Do
                    '继续追踪查找下个点
                    FindColor(j, i, TempBrightness, TempHue, TempSaturation)
                    ' A repeat means tracking made no progress. Stepping one column and leaving
                    ' this loop lets TrackingCurve_Call look for a fresh start.
                    If n > -1 AndAlso (i = points(0, n) And points(1, n) = j) Then
                        '重复
                        i += 1
                        Exit Do
                    Else
                        '添加
                        n += 1
                        '空间不够的话
                        If n > m Then
                            '重新分配空间
                            m += 1024
                            ReDim Preserve points(1, m)
                        End If
                        points(0, n) = i
                        points(1, n) = j

                        ' Both search windows are offset from j by Value_Inter: rows from j +
                        ' Value_Inter up to 10 further (below Color_y2), and rows from j -
                        ' Value_Inter down to 10 further (above Color_y). Example: j = 50 and
                        ' Value_Inter 2 give rows 52..61 and 48 down to 39.
                        Do While i < Me.Color_x2

                            '确定上下点
                            bottom = j + Me.Value_Inter
                            ' When the larger-row window would start at or past Color_y2, top is
                            ' set to 0, which leaves that window empty.
                            If bottom >= Me.Color_y2 Then
                                top = 0
                            Else
                                top = bottom + 10
                                If top > Me.Color_y2 Then top = Me.Color_y2
                            End If
                            bottom2 = j - Me.Value_Inter
                            ' Likewise, top2 = bottom2 + 1 empties the smaller-row window when it
                            ' would start at or before Color_y.
                            If bottom2 <= Me.Color_y Then
                                top2 = bottom2 + 1
                            Else
                                top2 = bottom2 - 10
                                If top2 < Me.Color_y Then top2 = Me.Color_y
                            End If

                            '没有误判原来的点
                            If n > 0 Then
                                ' Two consecutive points in one column mean the curve is running
                                ' vertically. The same column is searched again before moving
                                ' right: onward from bottom if the last step increased the row,
                                ' otherwise from top down to top2.
                                If points(0, n) = points(0, n - 1) Then
                                    '如果上一个点在当前点的上面
                                    If points(1, n) > points(1, n - 1) Then
                                        h = bottom
                                        Do While h < top
                                            TempColor = Me.BitTemp2.GetPixel(i, h)
                                            If ColorIsSimilarity(TempBrightness, TempHue, TempSaturation, TempColor) Then
                                                '找到下一个符合的点
                                                j = h

                                                GoTo label
                                            End If
                                            h += 1
                                        Loop
                                    Else
                                        k = top
                                        Do While k > top2
                                            TempColor = Me.BitTemp2.GetPixel(i, k)
                                            If ColorIsSimilarity(TempBrightness, TempHue, TempSaturation, TempColor) Then
                                                '找到下一个符合的点

                                                j = k

                                                GoTo label
                                            End If
                                            k -= 1
                                        Loop
                                    End If
                                End If
                            End If

                            ' Otherwise the next Value_Inter columns, stopping at Color_x2, are
                            ' tried one at a time.
                            i += 1
                            p = i + Me.Value_Inter
                            If p > Me.Color_x2 Then p = Me.Color_x2
                            Do While i < p
                                '由下往上查找,先查找靠近上一个点的方向
                                h = bottom
                                Do While h < top
                                    TempColor = Me.BitTemp2.GetPixel(i, h)
                                    If ColorIsSimilarity(TempBrightness, TempHue, TempSaturation, TempColor) Then
                                        '先向下延伸
                                        k = bottom2
                                        ' If both windows match in this column, the curve's
                                        ' direction is kept: when the previous point's row is
                                        ' larger than j, the smaller-row hit k is taken, otherwise
                                        ' h. For the second point there is no trend yet, so
                                        ' whichever of h and k is nearer mid_ns wins, with ties
                                        ' going to k.
                                        Do While k > top2
                                            TempColor = Me.BitTemp2.GetPixel(i, k)
                                            If ColorIsSimilarity(TempBrightness, TempHue, TempSaturation, TempColor) Then
                                                '上下都符合

                                                If n >= 1 Then
                                                    If points(1, n - 1) > j Then
                                                        '取下边的点
                                                        j = k
                                                        '向上
                                                        GoTo label
                                                    Else
                                                        '此时定位为下边
                                                        j = h
                                                        '向上
                                                        GoTo label
                                                    End If
                                                Else
                                                    '初始位置
                                                    If Math.Abs(mid_ns - k) > Math.Abs(mid_ns - h) Then
                                                        '更加靠近上边
                                                        j = h
                                                        '向上
                                                        GoTo label
                                                    Else
                                                        '此时定位为下边
                                                        j = k
                                                        '向上
                                                        GoTo label
                                                    End If
                                                End If

                                            End If
                                            k -= 1
                                        Loop
                                        '此时定位为下边
                                        j = h
                                        '向上
                                        GoTo label
                                    End If
                                    h += 1
                                Loop
                                '没有在上面找到,继续寻找下边
                                k = bottom2
                                Do While k > top2
                                    TempColor = Me.BitTemp2.GetPixel(i, k)
                                    If ColorIsSimilarity(TempBrightness, TempHue, TempSaturation, TempColor) Then
                                        '找到
                                        j = k
                                        '向上
                                        GoTo label
                                    End If
                                    k -= 1
                                Loop

                                ' No hit in either window moves one column right. Once p is
                                ' reached, the outer loop recomputes the same windows around the
                                ' unchanged j and keeps stepping toward Color_x2.
                                i += 1
                            Loop
                        Loop

                        ' Reached only when the columns ran out without a hit. This ends the
                        ' trace, and the outermost loop stops too because i has reached Color_x2.
                        Exit Do
' Every jump here carries the new (i, j). The loop then recentres it with FindColor and stores it.
label:
                    End If
                    '继续下一轮循环
                Loop
            Loop

            ' If n is still -1, no pixel in the region matched the colour.
            If n = -1 Then
                MessageBox.Show("请确认你拾取了曲线的颜色值", "失败")
            Else
                ' In append mode the new rows are numbered after the existing count; otherwise the
                ' table is replaced and numbered from 0. Each row holds index, x and y.
                If Me.CheckBox_Append.Checked Then
                    '在原来的基础上添加
                    j = Me.ListView_data.Items.Count
                    For i = 0 To n
                        ln1 = New ListViewItem
                        ln1.Text = j.ToString
                        ln1.SubItems.Add(points(0, i).ToString)
                        ln1.SubItems.Add(points(1, i).ToString)
                        Me.ListView_data.Items.Add(ln1)
                        j += 1
                    Next
                Else
                    Me.ListView_data.Items.Clear()
                    For i = 0 To n
                        ln1 = New ListViewItem
                        ln1.Text = i.ToString
                        ln1.SubItems.Add(points(0, i).ToString)
                        ln1.SubItems.Add(points(1, i).ToString)
                        Me.ListView_data.Items.Add(ln1)
                    Next
                End If

                MessageBox.Show("数据已经在左边的列表框里", "成功")
            End If
            ReDim points(0, 0)
        Catch ex As Exception
            ' Any exception in the scan, for example GetPixel outside the bitmap, ends here. The
            ' weights below are still restored because the Catch does not rethrow.
            MessageBox.Show("获取数据失败", "出错")
        End Try
        '恢复按钮默认值
        Me.Hue_Weight = Saturation_Weight0
        Me.Saturation_Weight = Hue_Weight0
        Me.Brightness_Weight = Brightness_Weight0

    End Sub

    '跟踪曲线
    '跟踪成功返回True
    Private Function TrackingCurve_Call(ByRef x As Integer, ByRef y As Integer, ByRef x_up As Integer, ByRef y_up As Integer, ByRef y_down As Integer, ByRef Brightness As Single, ByRef Hue As Single, ByRef Saturation As Single) As Boolean
        ' Scans columns x to x_up - 1. In each column it first tries rows y to y_up - 1; on a hit
        ' it also searches rows y - 1 down to y_down + 1 and keeps whichever hit is nearer y, with
        ' ties going to the larger row. If no larger row matches, the first hit going down from y
        ' - 1 is used. x and y are updated in place, and False means no column matched.
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim TempColor As Color
        For i = x To x_up - 1
            For j = y To y_up - 1
                TempColor = Me.BitTemp2.GetPixel(i, j)
                If ColorIsSimilarity(Brightness, Hue, Saturation, TempColor) Then
                    x = i
                    '往下追溯找到最高点
                    For k = y - 1 To y_down + 1 Step -1
                        TempColor = Me.BitTemp2.GetPixel(i, k)
                        If ColorIsSimilarity(Brightness, Hue, Saturation, TempColor) Then
                            ' Example: start y = 50 with hits at j = 58 and k = 47. Since 8 > 3, y
                            ' becomes 47.
                            If j - y > y - k Then
                                y = k
                            Else
                                y = j
                            End If
                            Return True
                        End If
                    Next
                    y = j
                    Return True
                End If
            Next

            For j = y - 1 To y_down + 1 Step -1
                '不符合颜色值，寻找下段高点
                TempColor = Me.BitTemp2.GetPixel(i, j)
                If ColorIsSimilarity(Brightness, Hue, Saturation, TempColor) Then
                    '继续寻找高点
                    x = i
                    y = j

                    Return True
                End If
            Next

        Next
        Return False
    End Function
    '颜色是否相似
    Private Function ColorIsSimilarity(ByRef Brightness As Single, ByRef Hue As Single, ByRef Saturation As Single, ByRef c As Color) As Boolean
        ' Weighted squared distance in brightness, hue and saturation; a pixel matches when the
        ' distance is at most Color_MaxValue. Hue is taken the short way round the circle, so 359
        ' and 1 degrees are 2 apart.
        Dim dh As Single = Math.Abs(Hue - c.GetHue())
        If dh > 180 Then dh = 360 - dh
        If CSng(((Brightness - c.GetBrightness()) ^ 2) * (Brightness_Weight) + (dh ^ 2) * Hue_Weight + ((Saturation - c.GetSaturation()) ^ 2) * (Saturation_Weight)) <= Me.Color_MaxValue Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Recentres y0 on the stroke in column x0. It finds the farthest matching row within 10 above
    ''' (j) and within 10 below (i), each falling back to y0, then sets y0 to their midpoint.
    ''' Example: y0 = 50 with matches only on rows 50..55 gives j = 55, i = 50 and y0 = 52.
    ''' </summary>
    Private Sub FindColor(ByRef y0 As Integer, ByRef x0 As Integer, ByRef Brightness As Single, ByRef Hue As Single, ByRef Saturation As Single)
        '向上寻找下一个最大点
        Dim j As Integer = y0 + 10
        ' j is capped at Color_y2 - 1 so the scan stays inside the region's last row.
        If j < Me.Color_y2 Then
        Else
            j = Me.Color_y2 - 1
        End If
        Dim TempColor As Color
        Do While j > y0
            TempColor = Me.BitTemp2.GetPixel(x0, j)
            If ColorIsSimilarity(Brightness, Hue, Saturation, TempColor) Then Exit Do
            j -= 1
        Loop
        '向下寻找下一个最大点
        Dim i As Integer = y0 - 10
        ' i is floored at Color_y so the scan never goes above the region's first row.
        If i > Me.Color_y Then
        Else
            i = Me.Color_y
        End If
        Do While i < y0
            TempColor = Me.BitTemp2.GetPixel(x0, i)
            If ColorIsSimilarity(Brightness, Hue, Saturation, TempColor) Then Exit Do
            i += 1
        Loop
        y0 = (i + j) \ 2
    End Sub
    Private Sub ToolStripMenuItem15_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem15.Click
        '将当前数据导出到文件，是原点像素值，可以导出到 .txt, .xls
        Call ExportData(1)
    End Sub

    ''' <summary>
    ''' Loads a new picture from the clipboard: a clipboard image directly, otherwise the first file
    ''' in a copied file list that OpenFile accepts.
    ''' </summary>
    Private Sub ToolStripButton_paste_Click(sender As Object, e As EventArgs) Handles ToolStripButton_paste.Click
        If Clipboard.ContainsImage Then
            '粘贴图片
            Me.BitOld.Dispose()
            Me.BitOld = Clipboard.GetImage()

            If Not (Me.BitOld Is Nothing) Then
                If Me.MouseShow = MouseShowEnum.Rect Then
                    ToolStripButton_rect_Click(Nothing, Nothing)
                End If

                ' All three layers restart as copies of the pasted image, so no previous curve or
                ' overlay survives.
                Me.BitTemp.Dispose()
                Me.BitTemp = New Bitmap(Me.BitOld)
                Me.BitTemp2.Dispose()
                Me.BitTemp2 = New Bitmap(Me.BitOld)
                Me.BitTemp3.Dispose()
                Me.BitTemp3 = New Bitmap(Me.BitOld)

                Me.PictureBox_obj.SizeMode = PictureBoxSizeMode.AutoSize

                Me.PictureBox_obj.Image.Dispose()
                GC.Collect()
                Me.PictureBox_obj.Image = Me.BitTemp

                ' The region corners are reset to the whole image and the cursor mode to arrow for
                ' the new picture.
                Me.Color_x = -1
                Me.Color_x2 = -1
                Me.MouseShow = MouseShowEnum.Arrow
            Else
                MessageBox.Show("粘贴图片失败", "失败")
            End If
        ElseIf Clipboard.ContainsFileDropList Then
            Dim sc As Specialized.StringCollection = Clipboard.GetFileDropList
            Dim ss As String
            ' Stops at the first path for which OpenFile returns True. If none does, the no-image
            ' message is shown.
            For Each ss In sc
                If OpenFile(ss) Then
                    Return
                End If
            Next
            GoTo label_fail
        Else
label_fail:
            MessageBox.Show("剪贴板里不存在图片,您可以使用下面2种方式来获得图片:" & vbCrLf & "1、你可以按键盘上的 Print Screen SysRq 键来获取屏幕的快照.然后再按此键" & vbCrLf & "2、复制一份图片文件，然后再按此键", "没有图片数据")
        End If
    End Sub

    Private Sub FormPlotData_DragEnter(sender As Object, e As DragEventArgs) Handles Me.DragEnter
        ' Only file drops are accepted, shown as a copy; any other data is refused.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub FormPlotData_DragDrop(sender As Object, e As DragEventArgs) Handles Me.DragDrop
        ' Only the first dropped path is opened.
        OpenFile(CStr(e.Data.GetData(DataFormats.FileDrop)(0)))
    End Sub

    ''' <summary>
    ''' The dialog starts with the current pen colour. On OK the pen takes the chosen colour and the
    ''' curve is redrawn with it.
    ''' </summary>
    Private Sub 颜色ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 颜色ToolStripMenuItem.Click

        Dim d As New ColorDialog
        d.Color = PenDraw.Color
        If d.ShowDialog() = DialogResult.OK Then
            PenDraw.Color = d.Color
            绘制曲线ToolStripMenuItem_Click(Nothing, Nothing)
        End If
    End Sub
End Class
