' Menu and mouse handlers of FormPS that edit a stack of layers in Layer, kept index-aligned with
' the rows of ListView_Layer, with SelectLayerIndex (-1 for none) naming the layer most actions
' work on. Each layer keeps a history array Bit with Bit_Current_Index and Bit_Max_Index. Edits
' write a new bitmap after the current one and drop any later entries, while 上一帧 and 下一帧 step
' through the entries. Selections are shared state: a rectangle in Select_x1..Select_y2 (Select_x2
' = -1 when none) or a polygon in Select_P, both in picture coordinates that handlers shift by the
' layer's Left_x and Top_y and then shift back. DrawType holds the current mouse mode (3, 4, 7 and
' 24 are set here, 0 when none), and FormPSText is the text window that feeds previews and final
' text back through FormPS.DrawText.
Imports MathSword

Partial Public Class FormPS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Moves the selected pixels of the current frame into BitCut and pushes a new frame with those
    ''' pixels removed. The rectangle is used when Select_x2 is set, otherwise the polygon in
    ''' Select_P. A selection that misses the layer or is under 3 pixels across sets BitCut to
    ''' Nothing and changes nothing else.
    ''' </summary>
    Private Sub ToolStripMenuItem6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem6.Click '剪切到新图层
        If SelectLayerIndex <> -1 Then
            If Select_x2 <> -1 Then
                Dim sx1, sy1, sx2, sy2 As Integer
                ' Normalises the rectangle so sx1 is the left edge and sx2 the width, whichever
                ' corner was dragged first.
                If Select_x1 <= Select_x2 Then
                    sx1 = Select_x1
                    sx2 = Select_x2 - sx1
                Else
                    sx1 = Select_x2
                    sx2 = Select_x1 - sx1
                End If


                If Select_y1 <= Select_y2 Then
                    sy1 = Select_y1
                    sy2 = Select_y2 - sy1
                Else
                    sy1 = Select_y2
                    sy2 = Select_y1 - sy1
                End If

                ' Converts to layer-local coordinates and turns the width back into an inclusive
                ' right edge. Example: Select_x1 = 50, Select_x2 = 20 and Left_x = 10 give sx1 =
                ' 20 and width 30, then sx1 = 10 and sx2 = 40, which is columns 10 to 40 of the
                ' layer.
                sx1 = sx1 - Layer(SelectLayerIndex).Left_x
                sy1 = sy1 - Layer(SelectLayerIndex).Top_y

                sx2 = sx2 + sx1
                sy2 = sy2 + sy1


                With Layer(SelectLayerIndex).Bit(Layer(SelectLayerIndex).Bit_Current_Index)
                    ' These checks run before clamping, so a rectangle that only partly overlaps
                    ' the layer still passes, and the minimum size is judged on the unclamped
                    ' rectangle.
                    If sx1 >= .Width Or sx2 <= 0 Or sx2 - sx1 < 3 Then
                        BitCut = Nothing
                        Exit Sub
                    End If

                    If sy1 >= .Height Or sy2 <= 0 Or sy2 - sy1 < 3 Then
                        BitCut = Nothing
                        Exit Sub
                    End If
                    ' Clamps to the bitmap so GetPixel stays in range; the edges are inclusive,
                    ' hence Width - 1.
                    If sx1 <= 0 Then sx1 = 0
                    If sx2 >= .Width Then sx2 = .Width - 1

                    If sy1 <= 0 Then sy1 = 0
                    If sy2 >= .Height Then sy2 = .Height - 1


                    ' With inclusive edges the size is the edge difference plus one, which is 31
                    ' pixels wide in the example above.
                    BitCut = New Bitmap(sx2 - sx1 + 1, sy2 - sy1 + 1)


                    ' A new Bitmap starts fully transparent, so the cut area stays empty in the
                    ' new frame while the four loops below copy every pixel outside it.
                    Dim NewBit As New Bitmap(.Width, .Height)

                    For x = sx1 To sx2
                        For y = sy1 To sy2
                            BitCut.SetPixel(x - sx1, y - sy1, .GetPixel(x, y))
                        Next
                    Next


                    ' The left and right strips take the full height and the top and bottom strips
                    ' the full width; corner pixels are copied twice, with the same result.
                    For x = 0 To sx1 - 1
                        For y = 0 To .Height - 1
                            NewBit.SetPixel(x, y, .GetPixel(x, y))
                        Next
                    Next
                    For x = (sx2 + 1) To .Width - 1
                        For y = 0 To .Height - 1
                            NewBit.SetPixel(x, y, .GetPixel(x, y))
                        Next
                    Next

                    For y = 0 To sy1 - 1
                        For x = 0 To .Width - 1
                            NewBit.SetPixel(x, y, .GetPixel(x, y))
                        Next
                    Next

                    For y = (sy2 + 1) To .Height - 1
                        For x = 0 To .Width - 1
                            NewBit.SetPixel(x, y, .GetPixel(x, y))
                        Next
                    Next


                    ' When the current frame is in the last slot, the history array grows: ReDim
                    ' to Length + 16 adds 17 slots, so a length of 4 becomes 21.
                    If Layer(SelectLayerIndex).Bit.Length = Layer(SelectLayerIndex).Bit_Current_Index + 1 Then
                        ReDim Preserve Layer(SelectLayerIndex).Bit(Layer(SelectLayerIndex).Bit.Length + 16)
                    End If
                    Layer(SelectLayerIndex).Bit_Current_Index += 1
                    ' Making the new frame the maximum drops any frames that 下一帧 could have
                    ' returned to.
                    Layer(SelectLayerIndex).Bit_Max_Index = Layer(SelectLayerIndex).Bit_Current_Index
                    Layer(SelectLayerIndex).Bit(Layer(SelectLayerIndex).Bit_Current_Index) = NewBit

                    If Layer(SelectLayerIndex).IsVisible Then
                        NewDraw()
                    End If
                End With
            Else
                ' The polygon path needs at least four stored points.
                If Select_P.Length > 3 Then
                    With Layer(SelectLayerIndex)
                        Dim sx1 As Integer = Select_P(0).X
                        Dim sy1 As Integer = Select_P(0).Y
                        Dim sx2, sy2 As Integer
                        sx2 = sx1
                        sy2 = sy1
                        ' Bounding box of the polygon. ElseIf is enough because a point above the
                        ' running maximum cannot also be below the running minimum.
                        For x As Integer = 1 To Select_P.Length - 1
                            If Select_P(x).X > sx2 Then
                                sx2 = Select_P(x).X
                            ElseIf Select_P(x).X < sx1 Then
                                sx1 = Select_P(x).X
                            End If

                            If Select_P(x).Y > sy2 Then
                                sy2 = Select_P(x).Y
                            ElseIf Select_P(x).Y < sy1 Then
                                sy1 = Select_P(x).Y
                            End If
                        Next

                        sx2 = sx2 - sx1
                        sy2 = sy2 - sy1

                        sx1 = sx1 - .Left_x
                        sy1 = sy1 - .Top_y

                        sx2 = sx2 + sx1
                        sy2 = sy2 + sy1

                        ' Here the right and bottom edges are exclusive, so they clamp to Width
                        ' and Height rather than Width - 1, and the loops below stop at sx2 - 1.
                        If sx1 <= 0 Then sx1 = 0
                        If sx2 >= .Bit(0).Width Then sx2 = .Bit(0).Width
                        If sy1 <= 0 Then sy1 = 0
                        If sy2 >= .Bit(0).Height Then sy2 = .Bit(0).Height



                        If sx1 + 3 > sx2 Or sy1 + 3 > sy2 Then
                            BitCut = Nothing
                            Exit Sub
                        End If
                        BitCut = New Bitmap(sx2 - sx1, sy2 - sy1)

                        ' Select_P is shared with other handlers in picture coordinates. It is
                        ' shifted into layer space only for FillPolygon and shifted back near the
                        ' end.
                        For i As Integer = 0 To Select_P.Length - 1
                            Select_P(i).X -= .Left_x
                            Select_P(i).Y -= .Top_y
                        Next

                        ' Img is a mask sized from Bit(0): a white background with the polygon in
                        ' black. Any pixel that is not exactly white counts as inside.
                        Dim Img As New Bitmap(.Bit(0).Width, .Bit(0).Height)
                        Dim GraphObj As Graphics = Graphics.FromImage(Img)
                        SetHQForGraph(GraphObj)

                        Dim tempbit As New Bitmap(Img.Width, Img.Height)
                        Dim tmpcolor As Color = Color.White
                        Dim White As Integer = tmpcolor.ToArgb

                        GraphObj.Clear(Color.White)
                        GraphObj.FillPolygon(Brushes.Black, Select_P)
                        GraphObj.Save()

                        ' Pixels of the bounding box that lie inside the mask go to BitCut; pixels
                        ' of BitCut outside the polygon stay transparent.
                        For x = sx1 To sx2 - 1
                            For y = sy1 To sy2 - 1
                                If Img.GetPixel(x, y).ToArgb <> White Then
                                    BitCut.SetPixel(x - sx1, y - sy1, .Bit(.Bit_Current_Index).GetPixel(x, y))
                                End If
                            Next
                        Next


                        sx2 = Img.Width - 1
                        sy2 = Img.Height - 1
                        ' This is the opposite test, so tempbit keeps only the outside pixels and
                        ' each pixel of the box lands in exactly one of the two bitmaps.
                        For x = 0 To sx2
                            For y = 0 To sy2
                                tmpcolor = Img.GetPixel(x, y)
                                If tmpcolor.ToArgb() = White Then
                                    tempbit.SetPixel(x, y, .Bit(.Bit_Current_Index).GetPixel(x, y))
                                End If
                            Next
                        Next


                        GraphObj.Dispose()
                        Img.Dispose()
                        ' Same history push as the rectangle path: grow when full, advance, and
                        ' make the new frame the last one.
                        If (.Bit_Current_Index + 1) = .Bit.Length Then
                            ReDim Preserve .Bit(.Bit.Length + 16)
                        End If
                        .Bit_Current_Index += 1
                        .Bit_Max_Index = .Bit_Current_Index
                        .Bit(.Bit_Current_Index) = tempbit

                        For i As Integer = 0 To Select_P.Length - 1
                            Select_P(i).X += .Left_x
                            Select_P(i).Y += .Top_y
                        Next

                        If .IsVisible Then
                            NewDraw()
                        End If
                    End With
                End If
            End If
        End If
    End Sub

    Private Sub 取消ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 取消ToolStripMenuItem.Click
        ' Clears both kinds of selection through their -1 markers and puts bit0 back into the
        ' picture box, only when no mouse mode is active.
        If DrawType = 0 And SelectLayerIndex <> -1 Then
            Select_x1 = -1
            Select_x2 = -1
            Select_P(0).X = -1
            PictureBox_PS.Image = bit0
            Image_Is_From_Layer = True
        End If
    End Sub

    Private Sub 上一帧ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 上一帧ToolStripMenuItem.Click
        If SelectLayerIndex <> -1 Then
            CloseDrawType()
            ' Steps back one frame without discarding later frames, so 下一帧 can return to them.
            If Layer(SelectLayerIndex).Bit_Current_Index > 0 Then
                Layer(SelectLayerIndex).Bit_Current_Index -= 1
                If Layer(SelectLayerIndex).IsVisible Then
                    NewDraw()
                End If
            End If
        End If
    End Sub


    Private Sub 下一帧ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 下一帧ToolStripMenuItem.Click
        If SelectLayerIndex <> -1 Then
            CloseDrawType()
            ' Moves forward at most to Bit_Max_Index, the last frame written.
            If Layer(SelectLayerIndex).Bit_Current_Index < Layer(SelectLayerIndex).Bit_Max_Index Then
                Layer(SelectLayerIndex).Bit_Current_Index += 1
                If Layer(SelectLayerIndex).IsVisible Then
                    NewDraw()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Pastes as a new layer. The source is BitCut from the last cut if there is one, otherwise the
    ''' clipboard image, otherwise the first entry of a dropped-file list that loads as an image.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        If Not BitCut Is Nothing Then
            ReDim Preserve Layer(Layer.Length)
            NewLayer(BitCut)
        Else
            Dim BitNormLayer As Bitmap = Nothing
            '如果剪贴板里存的位图
            If Clipboard.ContainsImage Then
                BitNormLayer = Clipboard.GetImage()

            ElseIf Clipboard.ContainsFileDropList Then
                '如果剪贴板里面存的是文件
                Dim Enum_ As Specialized.StringEnumerator = Clipboard.GetFileDropList.GetEnumerator()
                Dim kk As String
                ' Files that fail to load are skipped, and the loop stops at the first one that
                ' loads.
                While Enum_.MoveNext
                    kk = Enum_.Current
                    Try
                        BitNormLayer = Bitmap.FromFile(kk) '加载文件
                    Catch ex As Exception
                        Continue While
                    End Try
                    Exit While
                End While
            End If
            If Not BitNormLayer Is Nothing Then
                BitNormLayer = BitNorm(BitNormLayer)
                ' Layer is grown only when rows already exist; with no rows the array is left at
                ' the single slot that 移除 resets it to.
                If ListView_Layer.Items.Count > 0 Then ReDim Preserve Layer(Layer.Length)
                NewLayer(BitNormLayer)
                ' Moves the selection to the new last row, relying on ListView rows and Layer
                ' entries sharing indexes.
                For Each obj In ListView_Layer.Items
                    obj.Selected = False
                Next
                SelectLayerIndex = Layer.Length - 1
                ListView_Layer.Items(SelectLayerIndex).Selected = True
            End If
        End If
    End Sub

    Private Sub PictureBox_PS_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_PS.MouseDown
        IsLeft = e.Button = Windows.Forms.MouseButtons.Left
        ' Shift plus the left button starts moving the selected layer.
        If SelectLayerIndex <> -1 And e.Button = Windows.Forms.MouseButtons.Left And Shift_Key Then
            CloseDrawType()
            DrawType = 4 '移动
            TimeLong = Environment.TickCount '防止按住时间过长情况下松开鼠标会移动一个像素
            ' Mouse_x and Mouse_y hold the offset between the screen cursor and the layer origin,
            ' so MouseUp can place the layer by subtraction.
            Mouse_x = MousePosition.X - Layer(SelectLayerIndex).Left_x
            Mouse_y = MousePosition.Y - Layer(SelectLayerIndex).Top_y
            IsChange = False
        ElseIf DrawType = 24 Then
            vecArray_.Clear()
            tempType_ = 1
            Mouse_x = -1
        End If
    End Sub

    Private Sub PictureBox_PS_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_PS.MouseUp
        If DrawType = 4 Then
            DrawType = 0
            ' The new position is applied only if IsChange was set during the drag. Example:
            ' Left_x = 100 with the cursor at screen x 500 on MouseDown gives Mouse_x = 400, and
            ' releasing at 530 gives Left_x = 130.
            If IsChange Then
                Layer(SelectLayerIndex).Left_x = MousePosition.X - Mouse_x
                Layer(SelectLayerIndex).Top_y = MousePosition.Y - Mouse_y
                If Layer(SelectLayerIndex).IsVisible Then
                    NewDraw()
                End If
            End If
        ElseIf DrawType = 24 Then
            ' DrawLines needs at least two points. g is passed in as Nothing and used right after,
            ' so NewBitAddLayer has to supply it.
            If vecArray_.Count > 1 Then

                Dim drawbit As Class_PS = Layer(SelectLayerIndex)
                Dim g As Graphics = Nothing
                NewBitAddLayer(drawbit, g)
                Dim pVec(0) As Point
                ReDim pVec(vecArray_.Count - 1)
                For i As Integer = 0 To pVec.Length - 1
                    pVec(i) = vecArray_(i)
                Next

                g.DrawLines(DrawLineColor, pVec)
                If drawbit.IsVisible Then
                    NewDraw()
                End If
                vecArray_.Clear()
            End If
            tempType_ = 0
        End If
    End Sub

    Private Sub 多边形ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 多边形ToolStripMenuItem.Click
        If SelectLayerIndex <> -1 Then
            CloseDrawType()
            Select_x1 = -1
            Select_x2 = -1
            ' Select_P restarts with one element; the cut and fill paths need more than three or
            ' two points before they use it.
            ReDim Select_P(0)
            DrawType = 3
            TimeLong = Environment.TickCount '防止按住时间过长情况下松开鼠标会移动一个像素

        End If

    End Sub

    Private Sub 填充ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 填充ToolStripMenuItem.Click
        If SelectLayerIndex <> -1 Then
            Dim g As Graphics = Nothing
            Dim DrawBit As Class_PS
            ' Fills the rectangle selection if there is one, otherwise a polygon of at least three
            ' points, on a new frame.
            If Select_x1 <> -1 And Select_x2 <> -1 Then
                DrawBit = Layer(SelectLayerIndex)
                NewBitAddLayer(DrawBit, g)
                ' Converts the rectangle to layer space, with Min for the corner and Abs for the
                ' size. Example: Select_x1 = 80, Select_x2 = 30 and Left_x = 10 give x1 = 20 and a
                ' width of 50.
                Dim x1 As Integer = Math.Min(Select_x1, Select_x2) - DrawBit.Left_x
                Dim x2 As Integer = Math.Abs(Select_x2 - Select_x1)
                Dim y1 As Integer = Math.Min(Select_y1, Select_y2) - DrawBit.Top_y
                Dim y2 As Integer = Math.Abs(Select_y2 - Select_y1)

                g.FillRectangle(DrawLineFill, x1, y1, x2, y2)
                g.Save()
                If DrawBit.IsVisible Then
                    NewDraw()
                End If

            ElseIf Select_P.Length > 2 Then
                DrawBit = Layer(SelectLayerIndex)
                NewBitAddLayer(DrawBit, g)
                ' Select_P is shifted into layer space only for FillPolygon and restored right
                ' after, because other handlers read it in picture coordinates.
                For i As Integer = 0 To Select_P.Length - 1
                    Select_P(i).X -= DrawBit.Left_x
                    Select_P(i).Y -= DrawBit.Top_y
                Next
                g.FillPolygon(DrawLineFill, Select_P)
                For i As Integer = 0 To Select_P.Length - 1
                    Select_P(i).X += DrawBit.Left_x
                    Select_P(i).Y += DrawBit.Top_y
                Next
                g.Save()
                If DrawBit.IsVisible Then
                    NewDraw()
                End If
            End If
        End If
    End Sub

    Private Sub 另存ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 另存ToolStripMenuItem.Click
        If Not bit0 Is Nothing Then
            Dim tempFile As New SaveFileDialog
            tempFile.Filter = "*.PNG|*.PNG|*.JPEG|*.JPEG"
            tempFile.FileName = GetTimeString()
            If tempFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Try
                    ' Only a name ending in .png, in any case, is saved as PNG; every other name,
                    ' including one chosen under the JPEG filter, is written as JPEG.
                    If tempFile.FileName.ToLower.EndsWith(".png") Then
                        bit0.Save(tempFile.FileName, Imaging.ImageFormat.Png)
                    Else
                        bit0.Save(tempFile.FileName, Imaging.ImageFormat.Jpeg)
                    End If
                    GotoFileAndSelectFile(tempFile.FileName)
                Catch ex As Exception
                    MessageBox.Show("保存出错:" & ex.Message())
                End Try
            End If
        End If
    End Sub

    Private Sub ListView_Layer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView_Layer.SelectedIndexChanged
        ' Takes the index of the first selected row; with no selection SelectLayerIndex keeps its
        ' previous value.
        Dim tmpSelectLayerIndex As Integer = 0

        For Each obj As ListViewItem In ListView_Layer.Items
            If obj.Selected Then
                SelectLayerIndex = tmpSelectLayerIndex
                Exit For
            End If
            tmpSelectLayerIndex += 1
        Next
        If SelectLayerIndex <> -1 Then
            ' The label shows the index one-based.
            Label_Layer.Text = "当前操作层ID:" & CStr(SelectLayerIndex + 1)
        End If
    End Sub

    Private Sub ContextMenuStrip2_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip2.Opening
        If ListView_Layer.SelectedItems.Count = 0 Then
            e.Cancel = True
        Else
            ' The layer menu does not open while a mouse mode is active.
            If DrawType <> 0 Then
                e.Cancel = True
            Else
                Dim lvsi As ListViewItem = ListView_Layer.SelectedItems(0)
                下移ToolStripMenuItem.Visible = lvsi.Index + 1 < ListView_Layer.Items.Count
                上移ToolStripMenuItem.Visible = 0 < lvsi.Index

                ' The menu text offers the opposite of the layer's current visibility.
                If Layer(SelectLayerIndex).IsVisible Then
                    隐藏ToolStripMenuItem.Text = "隐藏"
                Else
                    隐藏ToolStripMenuItem.Text = "显示"
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Swaps the layer with the one below it in Layer and in the list. Only the name in column 1
    ''' and the visibility mark in column 2 are swapped, so the row numbers in column 0 stay in
    ''' order. SelectLayerIndex + 1 stays in range because ContextMenuStrip2_Opening hides 下移 on the
    ''' last row.
    ''' </summary>
    Private Sub 下移ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 下移ToolStripMenuItem.Click
        Dim lvsi As ListViewItem = ListView_Layer.SelectedItems(0)
        Dim tempClass_PS As Class_PS = Layer(SelectLayerIndex)
        Layer(SelectLayerIndex) = Layer(SelectLayerIndex + 1)
        Layer(SelectLayerIndex + 1) = tempClass_PS
        Dim lvsi2 As ListViewItem = ListView_Layer.Items(lvsi.Index + 1)
        Dim xh As String = lvsi2.SubItems(1).Text
        lvsi2.SubItems(1).Text = lvsi.SubItems(1).Text
        lvsi.SubItems(1).Text = xh
        xh = lvsi2.SubItems(2).Text
        lvsi2.SubItems(2).Text = lvsi.SubItems(2).Text
        lvsi.SubItems(2).Text = xh
        ' The selection follows the moved layer to its new row.
        lvsi.Selected = False
        lvsi2.Selected = True
        SelectLayerIndex = lvsi2.Index
        NewDraw()
    End Sub

    ''' <summary>
    ''' Mirror of 下移: swaps with the row above, and 上移 is hidden on the first row.
    ''' </summary>
    Private Sub 上移ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 上移ToolStripMenuItem.Click
        Dim lvsi As ListViewItem = ListView_Layer.SelectedItems(0)
        Dim tempClass_PS As Class_PS = Layer(SelectLayerIndex)
        Layer(SelectLayerIndex) = Layer(SelectLayerIndex - 1)
        Layer(SelectLayerIndex - 1) = tempClass_PS
        Dim lvsi2 As ListViewItem = ListView_Layer.Items(lvsi.Index - 1)
        Dim xh As String = lvsi2.SubItems(1).Text
        lvsi2.SubItems(1).Text = lvsi.SubItems(1).Text
        lvsi.SubItems(1).Text = xh
        xh = lvsi2.SubItems(2).Text
        lvsi2.SubItems(2).Text = lvsi.SubItems(2).Text
        lvsi.SubItems(2).Text = xh
        lvsi.Selected = False
        lvsi2.Selected = True
        SelectLayerIndex = lvsi2.Index
        NewDraw()
    End Sub

    Private Sub 隐藏ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 隐藏ToolStripMenuItem.Click
        Dim lvsi As ListViewItem = ListView_Layer.SelectedItems(0)
        ' Toggles visibility and shows √ or × in column 2.
        Layer(SelectLayerIndex).IsVisible = Not Layer(SelectLayerIndex).IsVisible
        If Layer(SelectLayerIndex).IsVisible Then
            lvsi.SubItems(2).Text = "√"
        Else
            lvsi.SubItems(2).Text = "×"
        End If
        NewDraw()
    End Sub

    Private Sub 移除ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 移除ToolStripMenuItem.Click
        Dim lvsi As ListViewItem = ListView_Layer.SelectedItems(0)

        ListView_Layer.Items.Remove(lvsi)
        Dim i As Integer = 0
        ' Removing the last row resets Layer to a single empty slot and clears the selection.
        If ListView_Layer.Items.Count = 0 Then
            PictureBox_PS.Image.Dispose()
            ReDim Layer(0)
            SelectLayerIndex = -1
            Exit Sub
        End If
        ' Renumbers column 0 from 1 so the numbers match the new positions.
        For Each ls As ListViewItem In ListView_Layer.Items
            i += 1
            ls.SubItems(0).Text = i.ToString
        Next


        ' Shifts later layers down one slot over the removed one before the array shrinks.
        For i = SelectLayerIndex To Layer.Length - 2
            Layer(i) = Layer(i + 1)
        Next

        i = Layer.Length - 2
        ReDim Preserve Layer(i)

        ' Removing the last layer leaves SelectLayerIndex past the end, so it steps back. Example:
        ' with three layers, removing index 2 shrinks the array to indexes 0 and 1, and
        ' SelectLayerIndex becomes 1.
        If SelectLayerIndex > i Then
            SelectLayerIndex -= 1
        End If

        ListView_Layer.Items(SelectLayerIndex).Selected = True
        NewDraw()
    End Sub

    Private Sub 重命名ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 重命名ToolStripMenuItem.Click
        Dim temp As String
        Dim lvsi As ListViewItem = ListView_Layer.SelectedItems(0)
        temp = InputBoxStr("设置名称", "重命名", lvsi.SubItems(1).Text, Font)
        temp = Trim(temp)
        ' The name changes only when the trimmed input is non-empty and differs from the current
        ' name, and both the row and LayerName are updated.
        If temp <> "" And temp <> lvsi.SubItems(1).Text Then
            lvsi.SubItems(1).Text = temp
            Layer(SelectLayerIndex).LayerName = temp
        End If
    End Sub

    Private Sub 追加ToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 追加ToolStripMenuItem.Click, 追加ToolStripMenuItem1.Click
        If ListView_Layer.Items.Count = 0 Then '如果没有加载图片，则追加等效于打开
            打开ToolStripMenuItem1_Click(Nothing, Nothing)
        Else
            Dim ofd As New OpenFileDialog()
            ofd.Title = "追加"
            ofd.Filter = "*.PNG|*.PNG|*.JPEG|*.JPEG;*.JPG"
            ' Several files can be chosen, and each becomes its own layer.
            ofd.Multiselect = True
            If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then
                AppendFile(ofd.FileNames)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Adds one layer per file that loads. Failures are skipped without growing Layer because the
    ''' ReDim comes after the load. Growing for every file fits the case of existing rows, which is
    ''' how 追加 calls it.
    ''' </summary>
    Private Sub AppendFile(ByVal f As String())
        Dim ok As Boolean = False
        For Each str As String In f
            Dim bit As Bitmap
            Try
                bit = Bitmap.FromFile(str) '加载文件
                ReDim Preserve Layer(Layer.Length)
            Catch ex As Exception
                Continue For
            End Try
            bit = BitNorm(bit)
            NewLayer(bit)
            ok = True
        Next
        ' If any file loaded, the selection moves to the last layer added.
        If ok Then
            For Each obj As ListViewItem In ListView_Layer.Items
                obj.Selected = False
            Next
            SelectLayerIndex = Layer.Length - 1
            ListView_Layer.Items(SelectLayerIndex).Selected = True
        End If
    End Sub
    Private Sub ContextMenuStrip1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        ' Records where the menu opened, in picture box client coordinates, as the spot where 文本
        ' places its text.
        Position_open = PictureBox_PS.PointToClient(MousePosition)
    End Sub

    Private Sub ToolStripMenuItem4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem4.Click
        If Not (ListView_Layer.SelectedItems.Count = 0 Or DrawType <> 0) Then
            Dim idx As Integer = ListView_Layer.SelectedItems(0).Index '获得选中的下标
            ' Works on the layer of the first selected row rather than SelectLayerIndex.
            Dim temp As Class_PS = Layer(idx) '获得图层下标
            Dim a() As String
            ' Expects "x,y". Input without exactly one comma, or with a part that is not an
            ' integer, leaves the layer where it was.
            a = InputBoxStr("设置图层位置", "位置", temp.Left_x.ToString & "," & temp.Top_y.ToString, Font).Split(CChar(","))
            Dim newTop As Integer
            If a.Length = 2 Then
                ' idx is reused here to hold the new left position.
                If Integer.TryParse(a(0), idx) Then
                    If Integer.TryParse(a(1), newTop) Then
                        temp.Left_x = idx
                        temp.Top_y = newTop
                        If temp.IsVisible Then
                            NewDraw()
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub 文本ToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 文本ToolStripMenuItem1.Click
        If SelectLayerIndex <> -1 Then
            Dim MyForm As New FormPSText
            CloseDrawType()
            MyForm.x = Position_open.X
            MyForm.y = Position_open.Y
            MyForm.objfont = TextFont
            MyForm.Br = TextColor
            MyForm.angle = TextAngle
            MyForm.objf_ = Me
            ' Shown modeless; the text window previews and writes through DrawText on this form.
            MyForm.Show()
        End If
    End Sub

    Private Sub 线宽ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 线宽ToolStripMenuItem3.Click
        Const Str As String = "输入线宽[1,40]"
        Dim a As Integer
        Dim temp As String
        temp = InputBoxStr(Str, "线宽", DrawLineColor.Width.ToString, Font)
        If Integer.TryParse(temp, a) Then
            ' Values outside 1 to 40 are ignored, and the width stays as it was.
            If a >= 1 And a <= 40 Then
                DrawLineColor.Width = CSng(a)
            End If
        End If
    End Sub
    '闭合曲线  半闭合曲线 开启闭合曲线

    Private Sub 开启ToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 开启ToolStripMenuItem1.Click
        ' The first call starts collecting LinePoint, and the second ends the mode and draws the
        ' curve.
        If Not DrawType = 7 And SelectLayerIndex <> -1 Then
            CloseDrawType()
            DrawType = 7
            开启ToolStripMenuItem1.Text = "关闭"
            ReDim LinePoint(0)
            TimeLong = Environment.TickCount
        ElseIf DrawType = 7 Then
            开启ToolStripMenuItem1.Text = "开启"
            DrawType = 0
            If LinePoint.Length > 2 Then
                With Layer(SelectLayerIndex)
                    ' Drops the last stored point, so five points become four.
                    ReDim Preserve LinePoint(LinePoint.Length - 2)
                    Dim FlagIn As Boolean = False
                    Dim w As Integer = .Bit(.Bit_Current_Index).Width
                    Dim h As Integer = .Bit(.Bit_Current_Index).Height
                    Dim i As Integer
                    ' LinePoint is left in layer coordinates and is reset when the mode starts
                    ' again.
                    For i = 0 To LinePoint.Length - 1
                        LinePoint(i).X -= .Left_x
                        LinePoint(i).Y -= .Top_y
                        ' The curve is drawn only if at least one point lies strictly inside the
                        ' current frame.
                        If Not FlagIn AndAlso LinePoint(i).X > 0 And LinePoint(i).X < w AndAlso LinePoint(i).Y > 0 And LinePoint(i).Y < h Then
                            FlagIn = True
                        End If
                    Next
                    If FlagIn Then
                        ' A closed shape needs three points; with two it returns here, before
                        ' NewDraw.
                        If Line_IsClose And LinePoint.Length = 2 Then Exit Sub
                        Dim g As Graphics = Nothing
                        Dim DrawBit As Class_PS = Layer(SelectLayerIndex)
                        NewBitAddLayer(DrawBit, g)
                        ' The three outcomes are a filled closed shape, a closed outline, or an
                        ' open polyline, chosen by Line_IsClose and Line_Is_Fill.
                        If Line_IsClose Then
                            If Line_Is_Fill Then
                                g.FillPolygon(DrawLineFill, LinePoint)
                            Else
                                g.DrawPolygon(DrawLineColor, LinePoint)
                            End If
                        Else
                            g.DrawLines(DrawLineColor, LinePoint)
                        End If
                        g.Save()
                    End If
                End With

            End If
            ' Runs whenever the mode ends, even when nothing was drawn.
            NewDraw()
        End If
    End Sub
End Class

''' <summary>
''' The text tool of FormPS: the text typed here is previewed at (x, y) on the picture of objf_
''' as it changes, and written onto the selected layer with 确定. Font, colour and angle start
''' from the values FormPS last used, and DrawText keeps the ones chosen here.
''' </summary>
Public Class FormPSText
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Picture box client position of the text, set from Position_open.
    ''' </summary>
    Public x As Integer
    Public y As Integer
    Public objfont As Font
    ''' <summary>
    ''' Replaced, not modified, when a colour is picked.
    ''' </summary>
    Public Br As SolidBrush
    ''' <summary>
    ''' Must lie between -360 and 360, the range of NumericUpDown_Angle, or setting its Value in
    ''' Load throws.
    ''' </summary>
    Public angle As Single
    Public objf_ As FormPS

    Private WithEvents TextBox_Text As New TextBox With {.Multiline = True, .Left = 8, .Top = 8, .Width = 300, .Height = 80}
    Private WithEvents Button_Font As New Button With {.Text = "字体", .Left = 8, .Top = 96, .Width = 70}
    Private WithEvents Button_Color As New Button With {.Text = "颜色", .Left = 84, .Top = 96, .Width = 70}
    Private Label_Angle As New Label With {.Text = "角度", .Left = 160, .Top = 100, .Width = 40}
    Private WithEvents NumericUpDown_Angle As New NumericUpDown With {.Left = 200, .Top = 96, .Width = 108, .Minimum = -360, .Maximum = 360}
    Private WithEvents Button_OK As New Button With {.Text = "确定", .Left = 154, .Top = 130, .Width = 75}
    Private WithEvents Button_Cancel As New Button With {.Text = "取消", .Left = 233, .Top = 130, .Width = 75}

    Public Sub New()
        Me.Text = "文本"
        Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
        Me.ClientSize = New Size(316, 162)
        Me.Controls.AddRange(New Control() {TextBox_Text, Button_Font, Button_Color, Label_Angle, NumericUpDown_Angle, Button_OK, Button_Cancel})
        ' Enter runs 确定, because the multiline box does not accept Return, and Escape runs 取消.
        Me.AcceptButton = Button_OK
        Me.CancelButton = Button_Cancel
    End Sub

    Private Sub FormPSText_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Setting Value raises ValueChanged when it differs from 0, which draws a first preview
        ' with the text still empty.
        NumericUpDown_Angle.Value = CDec(angle)
    End Sub

    Private Sub Preview()
        ' The last argument is False for a preview; Button_OK passes True to write the text.
        objf_.DrawText(TextBox_Text.Text, objfont, Br, x, y, angle, False)
    End Sub

    Private Sub TextBox_Text_TextChanged(sender As Object, e As EventArgs) Handles TextBox_Text.TextChanged
        Preview()
    End Sub

    Private Sub NumericUpDown_Angle_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_Angle.ValueChanged
        angle = CSng(NumericUpDown_Angle.Value)
        Preview()
    End Sub

    Private Sub Button_Font_Click(sender As Object, e As EventArgs) Handles Button_Font.Click
        Dim fd As New FontDialog With {.Font = objfont}
        ' A new font is kept for this window and previewed at once.
        If fd.ShowDialog() = DialogResult.OK Then objfont = fd.Font : Preview()
    End Sub

    Private Sub Button_Color_Click(sender As Object, e As EventArgs) Handles Button_Color.Click
        Dim cd As New ColorDialog With {.Color = Br.Color}
        If cd.ShowDialog() = DialogResult.OK Then Br = New SolidBrush(cd.Color) : Preview()
    End Sub

    Private Sub Button_OK_Click(sender As Object, e As EventArgs) Handles Button_OK.Click
        ' With empty text nothing is written and the window just closes.
        If TextBox_Text.Text <> "" Then objf_.DrawText(TextBox_Text.Text, objfont, Br, x, y, angle, True)
        Close()
    End Sub

    Private Sub Button_Cancel_Click(sender As Object, e As EventArgs) Handles Button_Cancel.Click
        ' An empty preview puts the picture back as it was before the text.
        objf_.DrawText("", objfont, Br, x, y, angle, False)
        Close()
    End Sub
End Class
