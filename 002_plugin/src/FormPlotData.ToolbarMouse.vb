' Handles the toolbar, context-menu and mouse events of the form on which points are picked from
' an image. The current point is read from NumericUpDown_x3 and NumericUpDown_y3, and the point
' actions use it: adding a row to ListView_data kept sorted by x, setting reference points 1 and
' 2, applying the search marker, or recording rectangle corners. MouseShow chooses what a left
' click on the picture does: 1 inserts a point, 2 collects one corner in Color_x/Color_y and then
' one in Color_x2/Color_y2, where -1 means that corner is not set. Holding Ctrl with the left
' button down on the panel drags the whole form, using the cursor and form positions captured on
' mouse down.
Partial Public Class FormPlotData
    Inherits System.Windows.Forms.Form

    ''MouseShow 鼠标和右键显示:1鼠标标记点,2划线
    ''Color_x为画矩形的起始点x,y为画矩形的起始点y，-1为空
    Private Sub ToolStripMenuItem23_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem23.Click
        '记录个数
        Dim TotalN = ListView_data.Items.Count
        '取消所有的选择
        For Each ListView_Item As ListViewItem In ListView_data.SelectedItems
            ' Clearing the selection first means only the new row is selected afterwards, so the
            ' redraw below works on that point alone.
            ListView_Item.Selected = False
        Next
        '插入一个新的点
        Dim ListView_Item2 As ListViewItem = New ListViewItem()
        ' The first column holds the row index; it starts as the old count and is renumbered below
        ' if the row lands earlier in the list.
        ListView_Item2.Text = TotalN.ToString()

        ListView_Item2.SubItems.Add(NumericUpDown_x3.Value.ToString())
        ListView_Item2.SubItems.Add(NumericUpDown_y3.Value.ToString())
        Dim N1 As Integer
        If TotalN <> 0 Then
            '找到插入位置从小到大排列
            For N1 = 0 To TotalN - 1
                ' The new row goes before the first row whose x is strictly greater, which keeps x
                ' ascending. For example, with x values 1, 3, 5 and a new x of 4, it is inserted
                ' at index 2, giving 1, 3, 4, 5; a tie is placed after the existing equal rows.
                If CDec(ListView_data.Items(N1).SubItems(1).Text) > NumericUpDown_x3.Value Then


                    ListView_data.Items.Insert(N1, ListView_Item2)
                    GoTo 100
                End If
            Next
            ' This is reached only when no row has a larger x. After the loop N1 equals TotalN, so
            ' the renumbering below touches just the appended row.
            ListView_data.Items.Add(ListView_Item2)
100:
            ' The list now has TotalN+1 rows, so this renumbers from the insertion point to the
            ' last index. In the example above, rows 2 and 3 get the texts "2" and "3".
            For N1 = N1 To TotalN
                ListView_data.Items(N1).SubItems(0).Text = N1.ToString()
            Next
        Else
            ListView_data.Items.Add(ListView_Item2)
        End If
        ListView_Item2.Selected = True

        ' The curve is redrawn at once only when drawing by selected rows and auto-draw are both
        ' on.
        If RadioButton_SelectID.Checked And CheckBox_Draw.Checked Then 绘制曲线ToolStripMenuItem_Click(Nothing, Nothing)

    End Sub

    Private Sub 应用ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 应用ToolStripMenuItem.Click
        ''应用查找点
        Me.Search_X = NumericUpDown_x3.Value
        Me.Search_Y = NumericUpDown_y3.Value
        Me.SearchApplay = True
        Dim g As Graphics = Graphics.FromImage(Me.PictureBox_obj.Image)
        SetHQForGraph(g)
        Me.DrawSearch(g)
        g.Dispose()
    End Sub

    Private Sub ToolStripButton_open_Click(sender As Object, e As EventArgs) Handles ToolStripButton_open.Click
        Dim _openFile As OpenFileDialog = New OpenFileDialog()

        _openFile.Filter = "图片文件|*.jpg;*.jpeg;*.bmp;*.png;*.gif;*.tiff;*.emf;*.wmf;*.icon|*.*|*.*"
        If (_openFile.ShowDialog() = DialogResult.OK) Then

            ' The error message appears only when OpenFile reports that the chosen file could not
            ' be loaded.
            Dim msgBoxResult As Boolean = Me.OpenFile(_openFile.FileName)

            If msgBoxResult <> True Then
                MessageBox.Show("打开的文件无法识别。请检查是否是合格的图片文件!")
            End If

        End If

    End Sub
    Private Sub ToolStripMenuItem26_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem26.Click
        ' Each zoom item passes a fixed factor to Zooms: 1.05 to 1.2 here and below 1 in items 30
        ' to 33; items 6 and 7 pass 1.5 and 0.5.
        Me.Zooms(1.05)
    End Sub
    Private Sub ToolStripMenuItem27_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem27.Click
        Me.Zooms(1.1)
    End Sub

    Private Sub ToolStripMenuItem28_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem28.Click
        Me.Zooms(1.15)
    End Sub

    Private Sub ToolStripMenuItem29_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem29.Click
        Me.Zooms(1.2)
    End Sub

    Private Sub ToolStripMenuItem30_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem30.Click
        Me.Zooms(0.95)
    End Sub

    Private Sub ToolStripMenuItem31_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem31.Click
        Me.Zooms(0.9)
    End Sub

    Private Sub ToolStripMenuItem32_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem32.Click
        Me.Zooms(0.85)
    End Sub

    Private Sub ToolStripMenuItem33_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem33.Click
        Me.Zooms(0.8)
    End Sub

    Private Sub 二值图阈值ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 二值图阈值ToolStripMenuItem.Click
        Dim DefaultResponse As String
        Dim prompt As String = "[0-255]"
        Dim Title As String = "分隔值"
        ' The current GrayValue is offered as the default. A number outside 0 to 255 is ignored
        ' without a message, while non-numeric text makes CInt throw and shows the error box.
        DefaultResponse = InputBoxStr(prompt, Title, Me.GrayValue.ToString(), Label1.Font)
        Try
            Dim NewValue = CInt(DefaultResponse)

            If NewValue >= 0 And NewValue <= 255 Then
                Me.GrayValue = NewValue
            End If

        Catch ex As Exception
            MessageBox.Show("数据有误", "出错")
        End Try
    End Sub

    Private Sub ToolStripMenuItem6_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem6.Click
        Me.Zooms(1.5)
    End Sub

    Private Sub ToolStripMenuItem7_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem7.Click
        Me.Zooms(0.5)
    End Sub

    Private Sub ToolStripButton_rect_Click(sender As Object, e As EventArgs) Handles ToolStripButton_rect.Click
        ' Toggles between point mode 1 and rectangle mode 2, with the button colour showing mode
        ' 2. Entering mode 2 clears both corners so the next two clicks define a new rectangle. In
        ' both cases the search marker is switched off.
        If Me.MouseShow = 2 Then
            Me.MouseShow = 1
            Me.ToolStripButton_rect.BackColor = Me.ToolStripButton_open.BackColor

        Else
            Me.Color_x = -1
            Me.Color_x2 = -1
            Me.MouseShow = 2
            Me.ToolStripButton_rect.BackColor = Color.DarkGray
        End If
        Me.Search_X = -1
        Me.SearchApplay = False
    End Sub

    Private Sub DrawRectByMouse2()

        ' Starting again from a copy of BitTemp2 drops any rectangle drawn earlier; the search
        ' marker is then redrawn before the new edges.
        Me.BitTemp.Dispose()
        Me.BitTemp = New Bitmap(Me.BitTemp2)
        Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(Me.BitTemp)
        SetHQForGraph(g)
        Me.DrawSearch(g)

        ' These four lines join the corners (Color_x, Color_y) and (Color_x2, Color_y2), so the
        ' rectangle comes out right whichever corner was clicked first.
        g.DrawLine(Me.Draw10Pen, Me.Color_x2, Me.Color_y2, Me.Color_x, Me.Color_y2)
        g.DrawLine(Me.Draw10Pen, Me.Color_x2, Me.Color_y, Me.Color_x, Me.Color_y)
        g.DrawLine(Me.Draw10Pen, Me.Color_x, Me.Color_y2, Me.Color_x, Me.Color_y)
        g.DrawLine(Me.Draw10Pen, Me.Color_x2, Me.Color_y2, Me.Color_x2, Me.Color_y)
        g.Dispose()
        ' After this step the picture box shows the same bitmap object that BitTemp refers to.
        Me.PictureBox_obj.Image.Dispose()
        GC.Collect()
        Me.PictureBox_obj.Image = Me.BitTemp
    End Sub

    Private Sub PictureBox_obj_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox_obj.MouseClick

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            ' In point mode a left click adds the current coordinates as a row, exactly like the
            ' menu item.
            If Me.MouseShow = 1 Then
                Me.ToolStripMenuItem23_Click(Nothing, Nothing)
                Return
            End If

            If Me.MouseShow = 2 Then
                ' The first click stores corner one, and the second stores corner two and draws.
                ' Later clicks do nothing until a double click or re-entering mode 2 resets both
                ' corners to -1.
                If Me.Color_x = -1 Then
                    Me.Color_x = NumericUpDown_x3.Value
                    Me.Color_y = NumericUpDown_y3.Value

                Else
                    If Me.Color_x2 = -1 Then
                        Me.Color_x2 = NumericUpDown_x3.Value
                        Me.Color_y2 = NumericUpDown_y3.Value
                        Me.DrawRectByMouse2()

                    End If
                End If
                Return
            End If

        End If

    End Sub

    Private Sub PictureBox_obj_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles PictureBox_obj.MouseDoubleClick
        If Me.MouseShow = 2 Then
            ' Resetting both corners lets the next two clicks start a new rectangle. The rectangle
            ' already on the image remains until DrawRectByMouse2 runs again.
            Me.Color_x = -1
            Me.Color_x2 = -1
        End If
    End Sub

    Private Sub ToolStripMenuItem_point1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem_point1.Click
        NumericUpDown_x1.Value = NumericUpDown_x3.Value
        NumericUpDown_y1.Value = NumericUpDown_y3.Value
    End Sub

    Private Sub ToolStripMenuItem_point2_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem_point2.Click
        NumericUpDown_x2.Value = NumericUpDown_x3.Value
        NumericUpDown_y2.Value = NumericUpDown_y3.Value
    End Sub

    Private Sub 取消ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 取消ToolStripMenuItem.Click
        ' Only the flag is cleared; this handler does not erase a marker already drawn on the
        ' image.
        Me.SearchApplay = False
    End Sub

    Private Sub 颜色ToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles 颜色ToolStripMenuItem3.Click
        Dim MyColorDialog1 As New ColorDialog()
        ' The cast requires SearchColor to hold a SolidBrush when the dialog opens.
        MyColorDialog1.Color = CType(SearchColor, SolidBrush).Color


        If (MyColorDialog1.ShowDialog() = DialogResult.OK) Then
            SearchColor = New SolidBrush(MyColorDialog1.Color)
        End If


    End Sub

    Private Sub ToolStripMenuItem24_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem24.Click
        '记录个数
        Dim TotalN = ListView_data.SelectedItems.Count
        ' Builds one "x,y" line per selected row from columns 1 and 2, with no newline after the
        ' last line. Two rows give "1,2", a newline, then "3,4".
        If TotalN = 0 Then Return
        Dim N1 As Integer
        Dim ListView_Item As ListViewItem
        Dim ClipboardData As String = ""
        For N1 = 0 To TotalN - 2
            ListView_Item = ListView_data.SelectedItems.Item(N1)
            ClipboardData &= ListView_Item.SubItems(1).Text & "," & ListView_Item.SubItems(2).Text & vbNewLine
        Next
        ListView_Item = ListView_data.SelectedItems.Item(TotalN - 1)
        ClipboardData &= ListView_Item.SubItems(1).Text & "," & ListView_Item.SubItems(2).Text

        Clipboard.SetText(ClipboardData)

    End Sub

    Private Sub 鼠标取点ToolStripMenuItem_DropDownOpening(sender As Object, e As EventArgs) Handles 鼠标取点ToolStripMenuItem.DropDownOpening
        ' Inserting a point is enabled only in point mode, and the second item always follows that
        ' state.
        If Me.MouseShow = 1 Then
            ToolStripMenuItem23.Enabled = True
        Else
            ToolStripMenuItem23.Enabled = False
        End If
        取点ToolStripMenuItem.Enabled = ToolStripMenuItem23.Enabled
    End Sub

    Private Sub FormPlotData_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        ' Releasing any key clears CtrlDown, and the cursor goes back to the default if a
        ' Ctrl-drag was in progress.
        If CtrlDown And Me.MouseLeftDown Then Me.Cursor = Windows.Forms.Cursors.Default
        CtrlDown = False

    End Sub
   
    Private Sub Panel_Image_MouseDown(sender As Object, e As MouseEventArgs) Handles Panel_Image.MouseDown, PictureBox_obj.MouseDown
        ' A left press stores the screen cursor position and the form position as the drag origin.
        ' Any other button ends the drag.
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            MouseLeftDown = True
            Me.MouseLocation = System.Windows.Forms.Cursor.Position
            Me.Melocation.X = Me.Left
            Me.Melocation.Y = Me.Top

            If Me.CtrlDown Then Me.Cursor = Windows.Forms.Cursors.SizeAll

        Else
            If Me.MouseLeftDown And Me.CtrlDown Then Me.Cursor = Windows.Forms.Cursors.Default
            MouseLeftDown = False
        End If
    End Sub


    Private Sub Panel_Image_MouseUp(sender As Object, e As MouseEventArgs) Handles Panel_Image.MouseUp, PictureBox_obj.MouseUp
        If Me.MouseLeftDown And Me.CtrlDown Then Me.Cursor = Windows.Forms.Cursors.Default
        MouseLeftDown = False

    End Sub


    Private Sub Panel_Image_MouseMove(sender As Object, e As MouseEventArgs) Handles Panel_Image.MouseMove
        If Me.MouseLeftDown And Me.CtrlDown Then
            ' The form moves by the distance the cursor has travelled since the press. For
            ' example, a form at (100,50) with the press at (400,300) and the cursor now at
            ' (420,290) moves to (120,40). Only moves over Panel_Image shift the form.
            Me.Left = Me.Melocation.X + System.Windows.Forms.Cursor.Position.X - Me.MouseLocation.X
            Me.Top = Me.Melocation.Y + System.Windows.Forms.Cursor.Position.Y - Me.MouseLocation.Y
        End If
    End Sub

End Class
