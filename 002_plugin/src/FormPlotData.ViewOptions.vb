' Handles the menu, mouse and keyboard events of a form that edits an ordered list of (x, y)
' points in ListView_data, sets drawing pens, brushes and matching weights, converts the loaded
' image and marks a current point on it. Two bitmaps are shared. BitTemp2 is the base image, and
' the gray and threshold conversions change it in place. BitTemp is rebuilt as a fresh copy of
' BitTemp2 whenever an overlay is drawn, and is then assigned to PictureBox_obj. MouseShow chooses
' how DrawPointS marks the point held in NumericUpDown_x3/y3, and IsInPicture decides whether key
' presses move that point or step the list selection. Column 0 of each row holds the row's own
' index, so inserts and moves must rewrite the ID text of the rows that shift.
Partial Public Class FormPlotData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets the width of PenDraw. Blank or non-integer input leaves the width unchanged, and the
    ''' curve is redrawn only when the width actually changes.
    ''' </summary>
    Private Sub 线宽ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 线宽ToolStripMenuItem.Click
        Dim LineWidth As Integer = CInt(PenDraw.Width)
        Dim str1 As String
        str1 = InputBoxStr("输入线宽1-20", "线宽", LineWidth.ToString, Label1.Font)
        str1 = str1.Replace(" ", "")
        If str1 = "" Then Exit Sub
        Try
            LineWidth = CInt(str1)
        Catch ex As Exception
            Exit Sub
        End Try
        If PenDraw.Width <> LineWidth Then
            PenDraw.Width = LineWidth
            绘制曲线ToolStripMenuItem_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub 间隔ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 间隔ToolStripMenuItem.Click
        ' Moves the selected row by MoveInteral places and needs a selected row. For example, with
        ' 5 rows (MaxID 4), index 1 and MoveInteral 2, the row goes to index 3, and IDs are
        ' rewritten from 1 to 4.
        Dim MaxID As Integer = ListView_data.Items.Count - 1
        Dim index As Integer = ListView_data.SelectedIndices(0)
        '选中项索引
        If index + MoveInteral < 0 Or index + MoveInteral > MaxID Then MessageBox.Show("移动距离超出范围") : Exit Sub
        Dim mItem As ListViewItem = ListView_data.Items(index)
        index = index + MoveInteral
        ' Removing the row before inserting it keeps the count unchanged, so the target index is
        ' still valid for Insert.
        mItem.Remove()
        ListView_data.Items.Insert(index, mItem)
        mItem.Selected = True
        ' Here index is the new position and index - MoveInteral is the old one, so renumbering
        ' starts at whichever is lower, where the first row shifts.
        For i = Math.Min(index, index - MoveInteral) To MaxID
            ListView_data.Items(i).SubItems(0).Text = i.ToString
        Next
    End Sub

    ''' <summary>
    ''' Moves the selected row to a typed ID. For example, a row at 4 sent to ID 1 makes the rows
    ''' from 1 to MaxID renumber.
    ''' </summary>
    Private Sub 到IDToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 到IDToolStripMenuItem.Click
        Dim str1 As String
        str1 = InputBoxStr("请输入要移动到的ID号码", "移动到", "", Label1.Font)
        str1 = str1.Replace(" ", "")
        If str1 = "" Then Exit Sub
        Dim index As Integer
        Try
            index = CInt(str1)
        Catch ex As Exception
            MessageBox.Show("输入数据有误")
            Exit Sub
        End Try
        Dim MaxID As Integer = ListView_data.Items.Count - 1
        ' The ID is checked against the current row range before the selected row is read.
        If index < 0 Or index > MaxID Then MessageBox.Show("设置的ID超出范围") : Exit Sub
        Dim mItem As ListViewItem = ListView_data.SelectedItems(0)
        '选中项索引
        Dim oldIndex As Integer = mItem.Index
        mItem.Remove()
        ListView_data.Items.Insert(index, mItem)
        mItem.Selected = True
        ' Rows before the lower of the old and new positions keep their index, so renumbering
        ' starts there.
        For i = Math.Min(index, oldIndex) To MaxID
            ListView_data.Items(i).SubItems(0).Text = i.ToString
        Next
    End Sub

    ''' <summary>
    ''' Sets the step used by the interval-move command. A negative value moves a row up and a
    ''' positive one moves it down, and 0 is rejected because it would move nothing.
    ''' </summary>
    Private Sub 设置ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 设置ToolStripMenuItem.Click
        Dim str1 As String
        str1 = InputBoxStr("移动间隔,上移为负,下移为正", "间隔", MoveInteral.ToString, Label1.Font)
        str1 = str1.Replace(" ", "")
        If str1 = "" Then Exit Sub
        Dim TempValue As Integer
        Try
            TempValue = CInt(str1)
        Catch ex As Exception
            Exit Sub
        End Try
        If TempValue = 0 Then MessageBox.Show("间隔不能为0") : Exit Sub
        MoveInteral = TempValue
    End Sub

    ''' <summary>
    ''' Overwrites the selected row's x and y with the current spin-box values. With no selection it
    ''' does nothing.
    ''' </summary>
    Private Sub ToolStripMenuItem21_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem21.Click
        If ListView_data.SelectedItems.Count = 0 Then Exit Sub
        ListView_data.SelectedItems(0).SubItems(1).Text = NumericUpDown_x3.Value.ToString
        ListView_data.SelectedItems(0).SubItems(2).Text = NumericUpDown_y3.Value.ToString
    End Sub

    Private Sub ListView_data_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView_data.SelectedIndexChanged
        ' While the pointer is over the picture, selection changes neither redraw nor overwrite
        ' the spin boxes.
        If IsInPicture Then Exit Sub
        If ListView_data.SelectedItems.Count <= 0 Then Exit Sub

        ' The sub-item text converts implicitly to Integer, so a non-numeric cell would throw
        ' here.
        Dim x0 As Integer = ListView_data.SelectedItems(0).SubItems(1).Text
        Dim y0 As Integer = ListView_data.SelectedItems(0).SubItems(2).Text
        DrawLine(x0, y0)
        NumericUpDown_x3.Value = CInt(ListView_data.SelectedItems(0).SubItems(1).Text)
        NumericUpDown_y3.Value = CInt(ListView_data.SelectedItems(0).SubItems(2).Text)
    End Sub

    ''' <summary>
    ''' Adds a point built from the spin-box values. It goes right after the selected row if there
    ''' is one, otherwise it is appended with the next ID.
    ''' </summary>
    Private Sub ToolStripMenuItem18_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem18.Click
        Dim Lsi As ListViewItem
        If ListView_data.SelectedItems.Count > 0 Then
            Lsi = ListView_data.Items.Insert(ListView_data.SelectedItems(0).Index + 1, (ListView_data.SelectedItems(0).Index + 1).ToString)
            Lsi.SubItems.Add(NumericUpDown_x3.Value.ToString)
            Lsi.SubItems.Add(NumericUpDown_y3.Value.ToString)
            ' The insert shifts every later row, so all IDs are rewritten from 0.
            For i = 0 To ListView_data.Items.Count - 1
                ListView_data.Items(i).SubItems(0).Text = i.ToString
            Next
            ' The new row is not selected yet, so SelectedItems(0) here is still the old row.
            ' Deselecting it leaves only the new row selected.
            ListView_data.SelectedItems(0).Selected = False
            Lsi.Selected = True
        Else
            Lsi = ListView_data.Items.Add(ListView_data.Items.Count.ToString)
            Lsi.SubItems.Add(NumericUpDown_x3.Value.ToString)
            Lsi.SubItems.Add(NumericUpDown_y3.Value.ToString)
        End If
    End Sub

    Private Sub 折线ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 折线ToolStripMenuItem.Click
        ' The item's text switches between the two labels, and the curve is then redrawn.
        If 折线ToolStripMenuItem.Text = "折线" Then
            折线ToolStripMenuItem.Text = "曲线"
        Else
            折线ToolStripMenuItem.Text = "折线"
        End If
        绘制曲线ToolStripMenuItem_Click(Nothing, Nothing)
    End Sub

    Private Sub 灰度图ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 灰度图ToolStripMenuItem.Click
        If PictureBox_obj.Image Is Nothing Then Exit Sub
        ' Draws a disabled-style (grayed) rendering of BitTemp2 over itself, so the base image
        ' itself becomes gray and later overlays build on it.
        Dim g = Graphics.FromImage(BitTemp2)
        SetHQForGraph(g)
        ControlPaint.DrawImageDisabled(g, BitTemp2, 0, 0, Color.Transparent)
        g.Dispose()
        ' BitTemp is replaced by a copy of the changed base before it is shown in the picture box.
        BitTemp.Dispose()
        BitTemp = New Bitmap(BitTemp2)
        PictureBox_obj.Image.Dispose()
        GC.Collect()
        PictureBox_obj.Image = BitTemp
    End Sub

    ''' <summary>
    ''' Thresholds BitTemp2 in place pixel by pixel, using only the red channel. With GrayValue 128,
    ''' a pixel with R 100 becomes black and one with R 200 becomes white, and alpha is kept.
    ''' </summary>
    Private Sub 二值图ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 二值图ToolStripMenuItem1.Click
        If PictureBox_obj.Image Is Nothing Then Exit Sub
        Dim c As Color
        Dim gray As Integer
        For m = 0 To BitTemp2.Width - 1
            For n = 0 To BitTemp2.Height - 1
                c = BitTemp2.GetPixel(m, n)
                gray = c.R
                If gray < GrayValue Then
                    gray = 0
                Else
                    gray = 255
                End If
                BitTemp2.SetPixel(m, n, Color.FromArgb(c.A, gray, gray, gray))
            Next
        Next
        BitTemp.Dispose()
        BitTemp = New Bitmap(BitTemp2)
        PictureBox_obj.Image.Dispose()
        GC.Collect()
        PictureBox_obj.Image = BitTemp
    End Sub

    Private Sub RadioButton_SelectID_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_SelectID.CheckedChanged
        ' CheckBox_Draw is usable only while RadioButton_SelectID is checked.
        CheckBox_Draw.Enabled = RadioButton_SelectID.Checked
    End Sub

    ''' <summary>
    ''' Stores the absolute value, so an input of -2 becomes a weight of 2. Unparsable input shows
    ''' an error and keeps the old weight.
    ''' </summary>
    Private Sub 亮度权重ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 亮度权重ToolStripMenuItem1.Click
        Dim strtemp As String
        strtemp = InputBoxStr("", "亮度权重", Brightness_Weight.ToString, Label1.Font)
        Try
            Dim tempvalue As Double = CDbl(strtemp)
            Brightness_Weight = Math.Abs(tempvalue)
        Catch ex As Exception
            MessageBox.Show("输入参数有误", "出错")
        End Try
    End Sub

    ''' <summary>
    ''' Same handling as the brightness weight: the absolute value is stored, and bad input keeps
    ''' the old value.
    ''' </summary>
    Private Sub 色调权重ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 色调权重ToolStripMenuItem1.Click
        Dim strtemp As String
        strtemp = InputBoxStr("", "色调权重", Hue_Weight.ToString, Label1.Font)
        Try
            Dim tempvalue As Double = CDbl(strtemp)
            Hue_Weight = Math.Abs(tempvalue)
        Catch ex As Exception
            MessageBox.Show("输入参数有误", "出错")
        End Try
    End Sub

    ''' <summary>
    ''' Same handling as the other weights, applied to Saturation_Weight.
    ''' </summary>
    Private Sub 饱和度权重ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 饱和度权重ToolStripMenuItem1.Click
        Dim strtemp As String
        strtemp = InputBoxStr("", "饱和度权重", Saturation_Weight.ToString, Label1.Font)
        Try
            Dim tempvalue As Double = CDbl(strtemp)
            Saturation_Weight = Math.Abs(tempvalue)
        Catch ex As Exception
            MessageBox.Show("输入参数有误", "出错")
        End Try
    End Sub

    ''' <summary>
    ''' Accepts Color_MaxValue only in [0, 2π]. The bound 6.28318530717958 is 2π.
    ''' </summary>
    Private Sub 最大差值ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 最大差值ToolStripMenuItem.Click
        Dim strtemp As String
        strtemp = InputBoxStr("此参数范围[0,6.28318530717958]", "最大差值", Color_MaxValue.ToString, Label1.Font)
        Try
            ' The parsed Double is narrowed to Single before the range check.
            Dim tempvalue As Single = CDbl(strtemp)
            If tempvalue < 0 Or tempvalue > 6.28318530717958 Then MessageBox.Show("输入参数有误,此参数范围[0,6.28318530717958]", "出错") : Exit Sub
            Color_MaxValue = tempvalue
        Catch ex As Exception
            MessageBox.Show("输入参数有误", "出错")
        End Try
    End Sub

    ''' <summary>
    ''' Imports points from a text file that holds a comma-separated x list and a y list. The two
    ''' lists are separated by semicolons or line breaks.
    ''' </summary>
    Private Sub 导入数据ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 导入数据ToolStripMenuItem.Click
        Dim OFD As New OpenFileDialog
        Dim DataStr As String
        OFD.Filter = "*.txt|*.txt"
        If OFD.ShowDialog() = DialogResult.OK Then
            Try
                DataStr = My.Computer.FileSystem.ReadAllText(OFD.FileName, System.Text.Encoding.Default)
                ' Removes any label text that runs up to a "[", every "]", and all spaces. So "x =
                ' [1, 2, 3]" on one line and "y = [4, 5, 6]" on the next become "1,2,3" and
                ' "4,5,6" separated by a line break.
                Dim regex1 As New System.Text.RegularExpressions.Regex("[^;\n]+\[|]| +")
                DataStr = regex1.Replace(DataStr, "")
                ' Collapses each run of semicolons, CR and LF into one ";", which gives
                ' "1,2,3;4,5,6" for the example above.
                Dim regex2 As New System.Text.RegularExpressions.Regex("[;\r\n]+")
                DataStr = regex2.Replace(DataStr, ";")

                Dim xystr() As String = DataStr.Split(";")
                ' A single part means no second list was found.
                If xystr.Length = 1 Then
                    MessageBox.Show("导入数据无法识别", "出错")
                    Exit Sub
                End If

                Dim xstr() As String = xystr(0).Split(",")
                Dim ystr() As String = xystr(1).Split(",")
                Dim k, id, L As Integer
                ' The number of points comes from the x list. A shorter y list throws an index
                ' error, which the Catch reports, and extra y values are ignored.
                L = xstr.Length - 1
                Dim x(L), y(L) As Integer
                ' All values are converted before any row is added, so a bad value adds no rows at
                ' all.
                For k = 0 To L
                    x(k) = xstr(k)
                    y(k) = ystr(k)
                Next
                ' New IDs continue from the current row count.
                id = ListView_data.Items.Count
                Dim Lsi As ListViewItem
                For k = 0 To L
                    Lsi = New ListViewItem(id.ToString)
                    Lsi.SubItems.Add(x(k).ToString)
                    Lsi.SubItems.Add(y(k).ToString)
                    id = id + 1
                    ListView_data.Items.Add(Lsi)
                Next
            Catch ex As Exception
                MessageBox.Show("导入数据有误", "出错")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Sets Value_Inter, which must be at least 1.
    ''' </summary>
    Private Sub 间隔值ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 间隔值ToolStripMenuItem1.Click
        Dim strtemp As String
        strtemp = InputBoxStr("当前取值间隔 = " & Value_Inter.ToString, "取值间隔", Value_Inter.ToString, Label1.Font)
        Try
            Dim tempvalue As Integer = CInt(strtemp)
            If tempvalue < 1 Then

                MessageBox.Show("取值间隔值不能小于1")
            Else
                Value_Inter = tempvalue
            End If
        Catch ex As Exception
            MessageBox.Show("设置的数据有误")
        End Try
    End Sub

    ''' <summary>
    ''' Sets Value_Inter_Max, which must be at least 5.
    ''' </summary>
    Private Sub 范围值ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 范围值ToolStripMenuItem1.Click
        Dim strtemp As String
        strtemp = InputBoxStr("当前范围值 = " & Value_Inter_Max.ToString, "范围值", Value_Inter_Max.ToString, Label1.Font)
        Try
            Dim tempvalue As Integer = CInt(strtemp)
            If tempvalue < 5 Then
                MessageBox.Show("范围值不能小于5")
            Else
                Value_Inter_Max = tempvalue
            End If
        Catch ex As Exception
            MessageBox.Show("设置的数据有误")
        End Try
    End Sub

    ''' <summary>
    ''' Changes the marker pen's color and redraws the marker at the current spin-box point.
    ''' </summary>
    Private Sub 颜色ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 颜色ToolStripMenuItem1.Click
        Dim mCorlor As New ColorDialog
        mCorlor.Color = Draw10Pen.Color
        If mCorlor.ShowDialog = DialogResult.OK Then
            Draw10Pen.Color = mCorlor.Color
            Dim x0 As Integer = Convert.ToInt32(NumericUpDown_x3.Value)
            Dim y0 As Integer = Convert.ToInt32(NumericUpDown_y3.Value)
            DrawPointS(x0, y0)
            ' DrawPointS takes its coordinates ByRef and may clamp them, so the result is written
            ' back to the spin boxes.
            NumericUpDown_y3.Value = y0
            NumericUpDown_x3.Value = x0
        End If
    End Sub

    ''' <summary>
    ''' Sets the marker pen's width. Values outside 1..20 and unparsable input are ignored silently.
    ''' </summary>
    Private Sub 线宽ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 线宽ToolStripMenuItem1.Click
        Dim LineWidth As Integer = CInt(Draw10Pen.Width)
        Dim strtemp As String
        strtemp = InputBoxStr("线宽[1,20]", "线宽", LineWidth.ToString, Label1.Font)
        Try
            LineWidth = CInt(strtemp)
            If LineWidth < 1 Or LineWidth > 20 Then Exit Sub
        Catch ex As Exception
            Exit Sub
        End Try
        ' The redraw happens only when the width actually changes.
        If Draw10Pen.Width <> LineWidth Then
            Draw10Pen.Width = LineWidth
            Dim x0 As Integer = Convert.ToInt32(NumericUpDown_x3.Value)
            Dim y0 As Integer = Convert.ToInt32(NumericUpDown_y3.Value)
            DrawPointS(x0, y0)
            NumericUpDown_y3.Value = y0
            NumericUpDown_x3.Value = x0
        End If
    End Sub

    Private Sub 隐藏ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 隐藏ToolStripMenuItem.Click
        ' The menu text shows the action now available: "隐藏" (hide) while points are shown, "显示"
        ' (show) while they are hidden.
        IsShowPoint = Not IsShowPoint
        If IsShowPoint Then
            隐藏ToolStripMenuItem.Text = "隐藏"
        Else
            隐藏ToolStripMenuItem.Text = "显示"
        End If
        ' A redraw is needed only when both the select-ID mode and drawing are on.
        If RadioButton_SelectID.Checked And CheckBox_Draw.Checked Then
            绘制曲线ToolStripMenuItem_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub 颜色ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles 颜色ToolStripMenuItem2.Click
        Dim mCorlor As New ColorDialog
        If mCorlor.ShowDialog = DialogResult.OK Then
            ' The stock Brushes.Black is shared and must not be disposed, so only a brush created
            ' here earlier is released.
            If PointBrush IsNot Brushes.Black Then PointBrush.Dispose()
            PointBrush = New SolidBrush(mCorlor.Color)
            If RadioButton_SelectID.Checked And CheckBox_Draw.Checked Then
                绘制曲线ToolStripMenuItem_Click(Nothing, Nothing)
            End If
        End If
    End Sub

    Private Sub 大小ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 大小ToolStripMenuItem.Click
        Dim strtemp As String
        ' Sets PointSize, which must be at least 1. Bad input is ignored silently.
        strtemp = InputBoxStr("[1,]", "线宽", PointSize.ToString, Label1.Font)
        Dim tempvalue As Integer
        Try
            tempvalue = CInt(strtemp)
            If tempvalue < 1 Then Exit Sub
        Catch ex As Exception
            Exit Sub
        End Try

        PointSize = tempvalue
        If RadioButton_SelectID.Checked And CheckBox_Draw.Checked Then
            绘制曲线ToolStripMenuItem_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub FormPlotData_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' Ctrl records the cursor and form position at that moment. Any other key clears
        ' CtrlDown and restores the default cursor.
        If e.KeyValue = Keys.ControlKey Then
            ' Records where the cursor and the form are at the moment Ctrl goes down. If the left
            ' button is already held, the cursor changes to SizeAll.
            CtrlDown = True
            MouseLocation = Cursor.Position
            Melocation.X = Me.Left
            Melocation.Y = Me.Top
            If MouseLeftDown Then Me.Cursor = Cursors.SizeAll
            e.SuppressKeyPress = True
            Exit Sub
        Else
            If CtrlDown And MouseLeftDown Then Me.Cursor = Cursors.Default
            CtrlDown = False
        End If

        ' Over the picture, every key is consumed here and never reaches the list navigation
        ' below.
        If IsInPicture Then
            Select Case e.KeyValue
                ' Left, Up, Right and Down each move the crosshair by one pixel, and DrawPointS
                ' clamps it to the spin-box ranges.
                Case Is = Keys.Left
                    Dim x0 As Integer = Convert.ToInt32(NumericUpDown_x3.Value - 1)
                    Dim y0 As Integer = Convert.ToInt32(NumericUpDown_y3.Value)
                    DrawPointS(x0, y0)
                Case Is = Keys.Up
                    Dim x0 As Int32 = Convert.ToInt32(NumericUpDown_x3.Value)
                    Dim y0 As Int32 = Convert.ToInt32(NumericUpDown_y3.Value - 1)
                    DrawPointS(x0, y0)
                Case Is = Keys.Right
                    Dim x0 As Integer = Convert.ToInt32(NumericUpDown_x3.Value + 1)
                    Dim y0 As Integer = Convert.ToInt32(NumericUpDown_y3.Value)
                    DrawPointS(x0, y0)
                Case Is = Keys.Down
                    Dim x0 As Int32 = Convert.ToInt32(NumericUpDown_x3.Value)
                    Dim y0 As Int32 = Convert.ToInt32(NumericUpDown_y3.Value + 1)
                    DrawPointS(x0, y0)
                Case Is = Keys.F1
                    ' F1 and F2 act only in MouseShow mode 1. Each calls its menu handler and then
                    ' nudges the cursor one pixel to the right at LL0.
                    If MouseShow <> 1 Then Exit Select
                    ToolStripMenuItem23_Click(Nothing, Nothing)
LL0:
                    Cursor.Position = New Point(Cursor.Position.X + 1, Cursor.Position.Y)
                Case Is = Keys.F2
                    If MouseShow <> 1 Then Exit Select
                    取点ToolStripMenuItem_Click(Nothing, Nothing)
                    ' F2 jumps into the F1 case so that both keys share the cursor nudge.
                    GoTo LL0
            End Select
            e.SuppressKeyPress = True
            Exit Sub
        End If

        ' Left and Right step the list selection by one row, stop at either end, and need the list
        ' to have focus.
        If ListView_data.Focused = False Then Exit Sub
        If ListView_data.SelectedItems.Count = 0 Then Exit Sub
        Dim index As Integer = ListView_data.SelectedItems(0).Index
        If e.KeyValue = Keys.Left Then
            If index > 0 Then
                ListView_data.Items(index).Selected = False
                index = index - 1
                ListView_data.Items(index).Selected = True
            End If
        ElseIf e.KeyValue = Keys.Right Then
            If index < ListView_data.Items.Count - 1 Then
                ListView_data.Items(index).Selected = False
                index = index + 1
                ListView_data.Items(index).Selected = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Marks (x0, y0) on a fresh copy of BitTemp2 in the style set by MouseShow. Modes 0 and 1 draw
    ''' full-length lines, mode 3 draws a short cross and mode 2 delegates to the rectangle drawing.
    ''' Any other mode draws nothing.
    ''' </summary>
    Private Sub DrawPointS(ByRef x0 As Integer, ByRef y0 As Integer)
        Dim g As Graphics
        Dim temp1, temp2 As Integer
        ' Mode 3 clamps into local copies, so the caller's x0 and y0 stay unclamped, and the
        ' cursor move below uses the unclamped values.
        If MouseShow = 3 Then
            temp1 = x0
            temp2 = y0
            ' Maximum is Decimal, so the comparison is done in Decimal and converted back. For
            ' example, x 500 with Maximum 400 becomes 400, and -3 becomes 0.
            temp1 = Math.Max(0, Math.Min(temp1, NumericUpDown_x3.Maximum))
            temp2 = Math.Max(0, Math.Min(temp2, NumericUpDown_y3.Maximum))
            Try
                NumericUpDown_x3.Value = temp1
                NumericUpDown_y3.Value = temp2
                ' Shows the base image's color at the point. GetPixel throws for a point outside
                ' the bitmap even when it lies within the spin range, and then nothing is redrawn.
                Label_Color.BackColor = BitTemp2.GetPixel(temp1, temp2)
            Catch ex As Exception
                Exit Sub
            End Try
            BitTemp.Dispose()
            BitTemp = New Bitmap(BitTemp2)
            g = Graphics.FromImage(BitTemp)
            SetHQForGraph(g)
            ' Each arm of the cross is 10 pixels long around the point.
            g.DrawLine(Draw10Pen, temp1, temp2 + 10, temp1, temp2 - 10)
            g.DrawLine(Draw10Pen, temp1 + 10, temp2, temp1 - 10, temp2)
            g.Dispose()
            If MouseIsMove Then
                ' The cursor is placed 8 pixels right of and below the point, only while
                ' mouse-follow is on.
                Dim temppoint As Point = PictureBox_obj.PointToScreen(New Point(x0 + 8, y0 + 8))
                SetCursorPos(temppoint.X, temppoint.Y)
            End If
        ElseIf MouseShow = 1 Or MouseShow = 0 Then
            ' Modes 0 and 1 clamp the caller's own variables through ByRef, so callers see the
            ' clamped point.
            x0 = Math.Max(0, Math.Min(x0, NumericUpDown_x3.Maximum))
            y0 = Math.Max(0, Math.Min(y0, NumericUpDown_y3.Maximum))
            NumericUpDown_x3.Value = x0
            NumericUpDown_y3.Value = y0
            BitTemp.Dispose()
            BitTemp = New Bitmap(BitTemp2)
            g = Graphics.FromImage(BitTemp)
            SetHQForGraph(g)
            ' The full-length lines span the picture box's size, not the bitmap's.
            g.DrawLine(Draw10Pen, 0, y0, PictureBox_obj.Width, y0)
            g.DrawLine(Draw10Pen, x0, 0, x0, PictureBox_obj.Height)
            g.Dispose()
            ' Mode 0 updates the display but leaves the cursor where it is.
            If MouseShow = 0 Then
                PictureBox_obj.Image.Dispose()
                GC.Collect()
                PictureBox_obj.Image = BitTemp
                Exit Sub
            End If
            Dim temppoint As Point = PictureBox_obj.PointToScreen(New Point(x0 + 8, y0 + 8))
            SetCursorPos(temppoint.X, temppoint.Y)
        ElseIf MouseShow = 2 And Color_x <> -1 And Color_x2 <> -1 Then
            DrawRectByMouse2()
            Exit Sub
        Else
            Exit Sub
        End If
        PictureBox_obj.Image.Dispose()
        GC.Collect()
        PictureBox_obj.Image = BitTemp
    End Sub


    Private Sub Panel_Image_MouseEnter(sender As Object, e As EventArgs) Handles PictureBox_obj.MouseEnter
        IsInPicture = True

        ' Takes keyboard focus off ListView_data, so the list-navigation branch of KeyDown stays
        ' idle while the pointer is over the picture.
        TextBox_x1.Focus()
        TextBox_x1.BringToFront()
    End Sub

    Private Sub Panel_Image_MouseLeave(sender As Object, e As EventArgs) Handles PictureBox_obj.MouseLeave
        ' Clearing the flag lets list selection and list key navigation act again.
        IsInPicture = False
    End Sub

    Private Sub 开启ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 开启ToolStripMenuItem.Click
        OpenFun(True)
    End Sub
    Private Sub 关闭ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 关闭ToolStripMenuItem1.Click
        OpenFun(False)
    End Sub

    ''' <summary>
    ''' With False, MouseShow ends at 1 and a plain copy of the base image is shown, which drops any
    ''' marker. With True, rectangle mode is left first by calling its button handler, and the
    ''' short-cross mode 3 is set.
    ''' </summary>
    Private Sub OpenFun(flag As Boolean)
        If Not flag Then
            MouseShow = 0
            MouseShow = 1
        Else
            If MouseShow = 2 Then ToolStripButton_rect_Click(Nothing, Nothing)
            MouseShow = 3
            ' Without mouse-follow, the cross starts 2 pixels up and left of the picture's center.
            ' A 400×300 box gives (198, 148).
            If Not MouseIsMove Then
                NumericUpDown_x3.Value = PictureBox_obj.Width \ 2
                NumericUpDown_y3.Value = PictureBox_obj.Height \ 2
                Dim x0 As Integer = Convert.ToInt32(NumericUpDown_x3.Value - 2)
                Dim y0 As Integer = Convert.ToInt32(NumericUpDown_y3.Value - 2)
                x0 = Math.Max(0, Math.Min(x0, NumericUpDown_x3.Maximum))
                y0 = Math.Max(0, Math.Min(y0, NumericUpDown_y3.Maximum))
                Try
                    NumericUpDown_x3.Value = x0
                    NumericUpDown_y3.Value = y0
                    Label_Color.BackColor = BitTemp2.GetPixel(x0, y0)
                Catch ex As Exception
                    Exit Sub
                End Try
                BitTemp.Dispose()
                BitTemp = New Bitmap(BitTemp2)
                Dim g As Graphics = Graphics.FromImage(BitTemp)
                SetHQForGraph(g)
                g.DrawLine(Draw10Pen, x0, y0 + 10, x0, y0 - 10)
                g.DrawLine(Draw10Pen, x0 + 10, y0, x0 - 10, y0)
                g.Dispose()
                ' This path assigns the new bitmap without disposing the previous image or calling
                ' GC.Collect.
                PictureBox_obj.Image = BitTemp
                Exit Sub
            End If
        End If
        ' Reached when turning the mode off, or when turning it on with mouse-follow active.
        BitTemp.Dispose()
        BitTemp = New Bitmap(BitTemp2)
        GC.Collect()
        PictureBox_obj.Image = BitTemp
    End Sub

    Private Sub 鼠标跟随ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 鼠标跟随ToolStripMenuItem.Click
        ' Mouse-follow decides whether mode 3 moves the system cursor to the marker and whether
        ' OpenFun places the cross at the center.
        MouseIsMove = Not MouseIsMove
    End Sub
End Class
