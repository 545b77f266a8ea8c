' Shows a loaded picture in PictureBox_obj, draws live overlays under the mouse, and keeps a list
' of picked points in ListView_data. BitOld holds the unscaled source, BitTemp2 the current,
' possibly scaled, working copy, and BitTemp the copy shown on screen; BitTemp3 is rebuilt
' alongside BitTemp2. On every mouse move BitTemp is recreated from BitTemp2 and the overlay is
' drawn on it, so no earlier overlay remains. MouseShow picks the overlay: 1 is a full crosshair,
' 2 a rubber-band rectangle, 3 a small cross with pixel colour sampling.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Imports TalteVio

Partial Public Class FormPlotData
    Inherits System.Windows.Forms.Form

    Private Sub FormPlotData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Icons are set at load time from ModuleIcon rather than in the designer.
        Me.ToolStripButton_open.Image = ModuleIcon.GetIcon("open")
        Me.ToolStripButton_paste.Image = ModuleIcon.GetIcon("paste")
        Me.ToolStripSplitButton_zoom.Image = ModuleIcon.GetIcon("zoom")
        Me.ToolStripSplitButton_image.Image = ModuleIcon.GetIcon("image")
        Me.ToolStripDropDownButton_line.Image = ModuleIcon.GetIcon("line")
        Me.ToolStripButton_rect.Image = ModuleIcon.GetIcon("rect")

        MouseShow = 1

        ' Keeps the form 30 px shorter than the screen's working area so it fits on screen.
        If Me.Height > My.Computer.Screen.WorkingArea.Height - 30 Then Me.Height = My.Computer.Screen.WorkingArea.Height - 30

        ' The labels take the font family of FormNumber.ContextMenuStrip11 and keep Label1's size;
        ' the other controls then share that one Font object.
        Label1.Font = New Font(FormNumber.ContextMenuStrip11.Font.FontFamily, Label1.Font.Size)
        Label10.Font = Label1.Font
        Label11.Font = Label1.Font
        Label12.Font = Label1.Font
        Label13.Font = Label1.Font
        Label14.Font = Label1.Font
        Label15.Font = Label1.Font
        Label16.Font = Label1.Font
        Label2.Font = Label1.Font
        Label3.Font = Label1.Font
        Label4.Font = Label1.Font
        Label5.Font = Label1.Font
        Label6.Font = Label1.Font
        Label7.Font = Label1.Font
        Label8.Font = Label1.Font
        Label9.Font = Label1.Font
        CheckBox_Append.Font = Label1.Font
        CheckBox_Draw.Font = Label1.Font
        RadioButton_Mouse.Font = Label1.Font
        RadioButton_SelectID.Font = Label1.Font

        ListView_data.Font = New Font(Label1.Font.FontFamily, ListView_data.Font.Size)
        ContextMenuStrip1.Font = New Font(Label1.Font.FontFamily, ContextMenuStrip1.Font.Size)
        ContextMenuStrip2.Font = ContextMenuStrip1.Font

        MouseIsMove = True

        ' Centres the form over FormNumber using integer division, e.g. FormNumber at Left 100 and
        ' Width 800 with this form 600 wide gives Left = 100 + 200 \ 2 = 200.
        Me.Left = FormNumber.Left + (FormNumber.Width - Me.Width) \ 2
        Me.Top = FormNumber.Top + (FormNumber.Height - Me.Height) \ 2

        If Me.Left < 0 Then Me.Left = 0
        If Me.Top < 0 Then
            Me.Top = 0
        ElseIf Me.Top > Screen.PrimaryScreen.WorkingArea.Height - 200 Then
            Me.Top = 0
        End If

        Value_Inter = 20
        Value_Inter_Max = 20

        Me.TopMost = FormNumber.TopMost
        Me.TopLevel = True

        ' The three weights add up to 1.0 (0.6 + 0.1 + 0.3).
        Brightness_Weight = 0.6
        Saturation_Weight = 0.1
        Hue_Weight = 0.3
        Color_MaxValue = 0.01

        ' These 4x4 placeholders exist so that OpenFile, Zooms and the reset handler can call
        ' Dispose on every bitmap without a null check.
        PictureBox_obj.Image = New Bitmap(4, 4)
        BitTemp = New Bitmap(4, 4)
        BitTemp2 = New Bitmap(4, 4)
        BitTemp3 = New Bitmap(4, 4)

        BitOld = New Bitmap(4, 4)
    End Sub

    Private Function OpenFile(ByRef bit As Bitmap) As Boolean
        ' Leaves rectangle mode through its toolbar handler before the image is replaced.
        If MouseShow = 2 Then ToolStripButton_rect_Click(Nothing, Nothing)

        BitOld.Dispose()
        ' The source is copied into BitOld, so the caller may dispose its own bitmap afterwards,
        ' as the file overload does.
        BitOld = New Bitmap(bit)

        BitTemp.Dispose()
        BitTemp = New Bitmap(BitOld)

        BitTemp2.Dispose()
        BitTemp2 = New Bitmap(BitOld)

        BitTemp3.Dispose()
        BitTemp3 = New Bitmap(BitOld)

        ' AutoSize makes the picture box take the bitmap's size, which raises SizeChanged and
        ' resets the coordinate maxima.
        PictureBox_obj.SizeMode = PictureBoxSizeMode.AutoSize
        PictureBox_obj.Image.Dispose()
        GC.Collect()
        PictureBox_obj.Image = BitTemp

        ' The value -1 means no rectangle corner and no search marker; the mouse-move handler and
        ' DrawSearch test for these values.
        Color_x = -1 : Color_x2 = -1
        Search_X = -1 : Search_Y = -1
        SearchApplay = False

        导入数据ToolStripMenuItem.Enabled = True
        ' Points picked on the previous image are dropped.
        ListView_data.Items.Clear()

        MouseShow = 1
        启用ToolStripMenuItem.Text = "开启"
    End Function

    Private Function OpenFile(ByRef FileName As String) As Boolean

        Try
            ' The bitmap read from the file is copied by the other overload and then disposed. Any
            ' exception, such as a missing file or an unreadable format, makes the method return
            ' False.
            Dim t As Bitmap = Bitmap.FromFile(FileName)
            OpenFile(t)
            t.Dispose()
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    Private Sub Zooms(ByVal h As Double)
        ' h is a factor relative to the width now shown. With AutoSize the box width matches
        ' BitTemp2, e.g. 400 * 1.5 / 400 = 1.5, so hx = 600. The conversion to Integer rounds,
        ' e.g. 499.5 becomes 500.
        h = PictureBox_obj.Width * h / BitTemp2.Width

        Dim hx As Integer = BitTemp2.Width * h
        Dim hy As Integer = BitTemp2.Height * h

        BitTemp2.Dispose()
        ' Each scaled copy is resampled from BitOld, not from the last scaled bitmap, so repeated
        ' zooms do not build up resampling loss.
        BitTemp2 = New Bitmap(BitOld, hx, hy)

        BitTemp3.Dispose()
        BitTemp3 = New Bitmap(BitTemp2)

        BitTemp.Dispose()
        BitTemp = New Bitmap(BitTemp2)

        PictureBox_obj.Image.Dispose()
        GC.Collect()
        PictureBox_obj.Image = BitTemp

        If MouseShow = 2 Then ToolStripButton_rect_Click(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Restores the working bitmaps to the original size. BitOld, the point list and the markers
    ''' are left unchanged.
    ''' </summary>
    Private Sub 重置ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 重置ToolStripMenuItem1.Click
        BitTemp.Dispose()
        BitTemp = New Bitmap(BitOld)

        BitTemp2.Dispose()
        BitTemp2 = New Bitmap(BitOld)

        BitTemp3.Dispose()
        BitTemp3 = New Bitmap(BitOld)

        PictureBox_obj.SizeMode = PictureBoxSizeMode.AutoSize
        PictureBox_obj.Image.Dispose()
        GC.Collect()
        PictureBox_obj.Image = BitTemp
    End Sub
    Private Sub PictureBox_obj_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox_obj.SizeChanged


        ' The maxima follow the picture box size; the mouse-move handler clamps coordinates to
        ' them.
        NumericUpDown_x1.Maximum = PictureBox_obj.Width
        NumericUpDown_x2.Maximum = PictureBox_obj.Width

        NumericUpDown_y1.Maximum = PictureBox_obj.Height
        NumericUpDown_y2.Maximum = PictureBox_obj.Height

        NumericUpDown_x3.Maximum = PictureBox_obj.Width
        NumericUpDown_y3.Maximum = PictureBox_obj.Height

        Application.DoEvents()
    End Sub

    Private Sub ContextMenuStrip2_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip2.Opening
        ' With no points the whole menu is disabled. Otherwise 上移 needs exactly one selected row,
        ' and 绘制曲线 needs at least two rows.
        If ListView_data.Items.Count = 0 Then
            ContextMenuStrip2.Enabled = False
        Else
            ContextMenuStrip2.Enabled = True
            If ListView_data.SelectedItems.Count = 1 Then 上移ToolStripMenuItem.Enabled = True Else 上移ToolStripMenuItem.Enabled = False
            If ListView_data.Items.Count > 1 Then 绘制曲线ToolStripMenuItem.Enabled = True Else 绘制曲线ToolStripMenuItem.Enabled = False
            If ListView_data.Items.Count = 0 Then 获取数据ToolStripMenuItem.Enabled = False Else 获取数据ToolStripMenuItem.Enabled = True
        End If
        If ListView_data.SelectedItems.Count = 0 Then ToolStripMenuItem24.Enabled = False Else ToolStripMenuItem24.Enabled = True
    End Sub

    Private Sub 启用ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 启用ToolStripMenuItem.Click
        If MouseShow = 2 Then ToolStripButton_rect_Click(Nothing, Nothing)
        MouseShow = 1
    End Sub

    Private Sub PictureBox_obj_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_obj.MouseMove
        ' While the left button and Ctrl are held, the form is dragged. Its new position is the
        ' saved form location plus the cursor's movement, e.g. Melocation (100,50), MouseLocation
        ' (300,200) and cursor (320,190) give Left 120, Top 40.
        If MouseLeftDown And CtrlDown = True Then

            Left = Melocation.X + Cursor.Position.X - MouseLocation.X
            Top = Melocation.Y + Cursor.Position.Y - MouseLocation.Y

        Else
            ' The pointer is offset by 8 px. Points 8 px or less from the top or left edge leave
            ' the handler without redrawing.
            Dim x As Integer = e.X - 8
            If x <= 0 Then Exit Sub
            Dim y As Integer = e.Y - 8
            If y <= 0 Then Exit Sub
            x = Math.Max(0, Math.Min(x, NumericUpDown_x3.Maximum))
            y = Math.Max(0, Math.Min(y, NumericUpDown_y3.Maximum))

            ' Rebuilding BitTemp from BitTemp2 clears the previous crosshair. The search marker is
            ' drawn before the lines, so the lines lie on top of it.
            If MouseShow = 1 Then
                NumericUpDown_x3.Value = x
                NumericUpDown_y3.Value = y

                BitTemp.Dispose()
                BitTemp = New Bitmap(BitTemp2)
                Dim g As Graphics = Graphics.FromImage(BitTemp)
                SetHQForGraph(g)
                DrawSearch(g)
                g.DrawLine(Draw10Pen, 0, y, PictureBox_obj.Width, y)
                g.DrawLine(Draw10Pen, x, 0, x, PictureBox_obj.Height)
                g.Dispose()
                PictureBox_obj.Image.Dispose()
                GC.Collect()
                PictureBox_obj.Image = BitTemp

            ElseIf MouseShow = 2 Then
                NumericUpDown_x3.Value = x
                NumericUpDown_y3.Value = y

                ' Once the first corner is set (Color_x not -1) and the second is not, four lines
                ' draw a rectangle from (Color_x, Color_y) to the cursor. After both corners are
                ' set only the refresh below runs; with no corner a crosshair is shown as in mode
                ' 1.
                If Color_x <> -1 Then
                    If Color_x2 = -1 Then
                        BitTemp.Dispose()
                        BitTemp = New Bitmap(BitTemp2)
                        Dim g As Graphics = Graphics.FromImage(BitTemp)
                        SetHQForGraph(g)
                        DrawSearch(g)
                        g.DrawLine(Draw10Pen, Color_x, Color_y, x, Color_y)
                        g.DrawLine(Draw10Pen, Color_x, y, x, y)
                        g.DrawLine(Draw10Pen, x, Color_y, x, y)
                        g.DrawLine(Draw10Pen, Color_x, Color_y, Color_x, y)
                        PictureBox_obj.Image.Dispose()
                        GC.Collect()
                        PictureBox_obj.Image = BitTemp
                    End If
                Else
                    BitTemp.Dispose()
                    BitTemp = New Bitmap(BitTemp2)
                    Dim g As Graphics = Graphics.FromImage(BitTemp)
                    SetHQForGraph(g)
                    DrawSearch(g)
                    g.DrawLine(Draw10Pen, 0, y, PictureBox_obj.Width, y)
                    g.DrawLine(Draw10Pen, x, 0, x, PictureBox_obj.Height)
                    PictureBox_obj.Image.Dispose()
                    GC.Collect()
                    PictureBox_obj.Image = BitTemp
                End If


            ElseIf MouseShow = 3 And MouseIsMove = True Then
                Try
                    NumericUpDown_x3.Value = x
                    NumericUpDown_y3.Value = y

                    Label_Color.BackColor = BitTemp2.GetPixel(x, y)
                Catch ex As Exception
                    Exit Sub
                End Try

                BitTemp.Dispose()
                BitTemp = New Bitmap(BitTemp2)
                Dim g As Graphics = Graphics.FromImage(BitTemp)
                SetHQForGraph(g)
                DrawSearch(g)
                ' A cross 20 px wide, centred on the pointer.
                g.DrawLine(Draw10Pen, x, y + 10, x, y - 10)
                g.DrawLine(Draw10Pen, x + 10, y, x - 10, y)
                PictureBox_obj.Image.Dispose()
                GC.Collect()
                PictureBox_obj.Image = BitTemp
            End If
            PictureBox_obj.Refresh()
        End If
    End Sub
    Private Sub DrawSearch(ByRef g As Graphics)
        ' Draws a filled triangle pointing right with its tip at the search point, 10 px long and
        ' 12 px tall, e.g. (50,30) gives (40,36), (50,30) and (40,24). A Search_X of 0 or less
        ' counts as no marker.
        If SearchApplay = True And Search_X > 0 Then
            Dim t(2) As Point
            t(0).X = Search_X - 10
            t(0).Y = Search_Y + 6

            t(1).X = Search_X
            t(1).Y = Search_Y

            t(2).X = Search_X - 10
            t(2).Y = Search_Y - 6

            g.FillPolygon(SearchColor, t)
        End If
    End Sub

    Private Sub 取点ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 取点ToolStripMenuItem.Click
        ' The new row's number is the row count before adding, so rows stay numbered 0 to n-1. It
        ' stores the current NumericUpDown_x3/y3 values.
        Dim i As Integer = ListView_data.Items.Count

        ' Clears the old selection so that only the new row ends up selected.
        For Each itm As ListViewItem In ListView_data.SelectedItems
            itm.Selected = False
        Next

        Dim itm2 As ListViewItem = New ListViewItem
        itm2.Text = i.ToString
        itm2.SubItems.Add(NumericUpDown_x3.Value.ToString)
        itm2.SubItems.Add(NumericUpDown_y3.Value.ToString)

        ListView_data.Items.Add(itm2)
        itm2.Selected = True

        ' When both options are checked, the curve is redrawn at once through the 绘制曲线 handler.
        If RadioButton_SelectID.Checked = True And CheckBox_Draw.Checked = True Then
            绘制曲线ToolStripMenuItem_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub 移除ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 移除ToolStripMenuItem.Click
        If ListView_data.SelectedItems.Count = 0 Then Exit Sub
        Dim i As Integer = 0
        ' Keeps the position of the first selected row, so that the selection can stay near the
        ' same place after removal.
        Dim p As Integer = ListView_data.SelectedItems(0).Index

        For Each itm As ListViewItem In ListView_data.SelectedItems
            ListView_data.Items.Remove(itm)
        Next

        ' Renumbers the remaining rows from 0 so their numbers match their positions again.
        For Each itm As ListViewItem In ListView_data.Items
            itm.Text = i.ToString
            i += 1
        Next

        ' Selects the row now at the old position, or the one before it if the tail was removed,
        ' e.g. removing row 4 of 5 selects row 3. An emptied list leaves nothing selected.
        If p < ListView_data.Items.Count Then
            ListView_data.Items(p).Selected = True
        ElseIf p > 0 Then
            ListView_data.Items(p - 1).Selected = True
        End If

    End Sub
End Class
