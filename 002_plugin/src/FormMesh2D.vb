''' <summary>
''' Loads a 2D mesh's nodes and then its triangle elements from text files through the native
''' routines in ModuleFun2, and renders the mesh as a square bitmap in PictureBox_image. Nodes must
''' be imported first, because element import refuses to run until isLoadNode_ is set. DrawImage
''' reads the current range and node positions back from ModuleFun2 and derives zoom_, startX_ and
''' startY_ to map world coordinates to pixels. The mouse-move handler and the nearest-node lookup
''' invert that same mapping. Overlay polylines from listNodeLine_ and listLine_ are drawn over the
''' mesh. The zoom menu items only change imageSize_, clamped to 400..10000, and redraw when the
''' bitmap width no longer matches.
''' </summary>
Public Class FormMesh2D

    '导入节点
    Dim isLoadNode_ As Boolean = False

    '图像大小
    Dim imageSize_ As Double = 600
    '静态数据
    Dim xy3_(3) As Double

    '缩放比例
    Dim zoom_ As Double
    '原点
    Dim startX_ As Integer
    Dim startY_ As Integer

    '线条笔刷
    Dim linePen_ As New Pen(Brushes.Black, 1)
    Dim nodeIdLinePen_ As New Pen(Brushes.Red, 1)

    ''' <summary>
    ''' Set True by DrawImage once zoom_, startX_ and startY_ hold a valid mapping, and cleared on
    ''' every import, so the title-bar coordinate readout stops until the next successful draw.
    ''' </summary>
    Dim isOK_ As Boolean = False

    '节点直接数据
    Dim listNodeLine_ As New List(Of Integer())


    ''' <summary>
    ''' Each array holds flat world-coordinate pairs x0, y0, x1, y1, ..., with at least two points.
    ''' They are drawn without reference to node indices.
    ''' </summary>
    Dim listLine_ As New List(Of Double())

    ''' <summary>
    ''' Last mouse position in picture-box pixels, refreshed on every move and read later by the
    ''' nearest-node menu item.
    ''' </summary>
    Dim mx_ As Integer
    Dim my_ As Integer

    Private Sub 导入节点ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 导入节点ToolStripMenuItem1.Click
        Dim fileObj As New OpenFileDialog
        fileObj.Filter = "*.txt,*.data|*.txt;*.dat|*.*|*.*"
        If fileObj.ShowDialog = DialogResult.OK Then
            Dim fs As New IO.FileStream(fileObj.FileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            Dim sr As New IO.StreamReader(fs)
            If sr.EndOfStream Then
                sr.Close()
                MessageBox.Show("文件格式有误", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            sr.ReadLine()
            If sr.EndOfStream Then
                sr.Close()
                MessageBox.Show("文件格式有误", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            Dim text As String = sr.ReadLine()
            Dim nodeSize As Integer = -1
            If Not Integer.TryParse(text, nodeSize) Then
                sr.Close()
                MessageBox.Show("文件第2行必须为节点个数", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            If nodeSize < 1 Then
                sr.Close()
                MessageBox.Show("文件第2行必须为节点个数", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            ' The reader is closed here because the native loader opens the file by its path on
            ' its own.
            sr.Close()
            fs.Close()

            ' A new node set invalidates the old picture and the node indices stored in
            ' listNodeLine_, so both are discarded.
            If PictureBox_image.Image IsNot Nothing Then
                PictureBox_image.Image.Dispose()
                PictureBox_image.Image = Nothing
            End If
            listNodeLine_.Clear()
            isOK_ = False
            ' StringToHGlobalAnsi allocates unmanaged memory, which is released by FreeHGlobal
            ' after the result check on both the success and failure paths.
            Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(fileObj.FileName)
            ModuleFun2.mesh2D_loadNode(ptr, 2, nodeSize)
            ' Success means the loaded count equals the header count. For example, a header of 100
            ' with 98 nodes read is a failure, leaving isLoadNode_ False and blocking element
            ' import.
            If ModuleFun2.mesh2D_getNodeSize = nodeSize Then
                '导入成功
                isLoadNode_ = True
                MessageBox.Show("导入节点成功", "成功", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                isLoadNode_ = False
                MessageBox.Show("导入节点出错", "失败", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
        End If
    End Sub

    Private Sub 导入三角形单元ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 导入三角形单元ToolStripMenuItem.Click
        If isLoadNode_ = False Then
            MessageBox.Show("请先导入节点", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Dim fileObj As New OpenFileDialog
        fileObj.Filter = "*.txt,*.data|*.txt;*.dat|*.*|*.*"
        If fileObj.ShowDialog = DialogResult.OK Then
            Dim fs As New IO.FileStream(fileObj.FileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            Dim sr As New IO.StreamReader(fs)
            If sr.EndOfStream Then
                sr.Close()
                MessageBox.Show("文件格式有误", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            sr.ReadLine()
            If sr.EndOfStream Then
                sr.Close()
                MessageBox.Show("文件格式有误", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            Dim text As String = sr.ReadLine()
            Dim elementSize As Integer = -1
            If Not Integer.TryParse(text, elementSize) Then
                sr.Close()
                MessageBox.Show("文件第2行必须为单元个数", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            If elementSize < 1 Then
                sr.Close()
                MessageBox.Show("文件第2行必须为单元个数", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            sr.Close()
            fs.Close()

            If PictureBox_image.Image IsNot Nothing Then
                PictureBox_image.Image.Dispose()
                PictureBox_image.Image = Nothing
            End If
            isOK_ = False
            listNodeLine_.Clear()
            Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(fileObj.FileName)
            ModuleFun2.mesh2D_loadElement(ptr, 2, elementSize, 3)
            If ModuleFun2.mesh2D_getElementSize = elementSize Then
                '导入成功
                ModuleFun2.mesh2D_initBuild()
                DrawImage()
                MessageBox.Show("导入单元成功", "成功", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("导入单元出错", "失败", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
        End If
    End Sub

    Private Sub 说明ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 说明ToolStripMenuItem.Click
        MessageBox.Show("1. 节点文本每行格式: nodeId, nodeX, NodeY" + vbCrLf + "2. 三角形单元文本每行格式: elementID, nodeID1, nodeID2, nodeID3")
    End Sub
    ''' <summary>
    ''' Does nothing unless nodes are loaded and the element count is nonzero, so a node-only import
    ''' leaves the picture empty.
    ''' </summary>
    Private Sub DrawImage()
        If Me.isLoadNode_ Then
            Dim elementSize As Integer = ModuleFun2.mesh2D_getElementSize()
            If elementSize <> 0 Then
                ' nodeSize holds the last index, not the count, so the ReDim upper bounds below
                ' give arrays with exactly one slot per node.
                Dim nodeSize As Integer = ModuleFun2.mesh2D_getNodeSize() - 1
                Dim nodeX(0) As Double
                Dim nodeY(0) As Double
                ReDim nodeX(nodeSize)
                ReDim nodeY(nodeSize)
                ' xy3_ is read below as x min, x max, y min, y max: for example, w is xy3_(1) -
                ' xy3_(0).
                ModuleFun2.mesh2D_getCurrentRange(Me.xy3_(0))
                ModuleFun2.mesh2D_getSortNodePosition(nodeX(0), nodeY(0))
                Dim w As Double = Me.xy3_(1) - Me.xy3_(0)
                Dim h As Double = Me.xy3_(3) - Me.xy3_(2)
                Dim imagesize_int As Integer = CInt(Me.imageSize_)
                ' The larger extent decides the scale, leaving 100 px of total margin. With
                ' imageSize_ 600, w = 10 and h = 5, zoom_ = 500 / 10 = 50, so the mesh spans 500 ×
                ' 250 px.
                If w > h Then
                    Me.zoom_ = (imagesize_int - 100) / w
                Else
                    Me.zoom_ = (imagesize_int - 100) / h
                End If
                '开始坐标
                Me.startY_ = CInt(imagesize_int - ((imagesize_int - zoom_ * h) / 2))
                Me.startX_ = CInt(((imagesize_int - zoom_ * w) / 2))

                Me.isOK_ = True

                Dim ptf(0) As Point
                ReDim ptf(nodeSize)

                ' Every node is mapped with the same transform. A node at (x min + 2, y min + 1)
                ' lands at pixel (150, 375) in the example above.
                For i As Integer = 0 To nodeSize
                    ptf(i).X = CInt(Me.startX_ + ((nodeX(i) - Me.xy3_(0)) * Me.zoom_))
                    ptf(i).Y = CInt(Me.startY_ - ((nodeY(i) - Me.xy3_(2)) * Me.zoom_))
                Next


                Dim img As New Bitmap(imagesize_int, imagesize_int)
                Dim g As Graphics = Graphics.FromImage(img)
                g.Clear(Color.White)

                Dim elementArray(0) As Integer
                ' The buffer gets elementSize * 6 + 1 slots, and elementSize is then replaced by
                ' the element count that the call returns.
                ReDim elementArray(elementSize * 6)
                elementSize = ModuleFun2.mesh2D_getAllElementNodeID(elementArray(0))

                ' The layout as read: slot 0 is never used. Each element then takes one
                ' vertex-count slot, that many indices into ptf, and one trailing slot that is
                ' skipped. A triangle therefore uses five slots, e.g. slots 1–5 for the first and
                ' 6–10 for the second.
                Dim index As Integer = 0

                Dim size As Integer
                Dim ps(2) As Point
                For i As Integer = 1 To elementSize
                    index = index + 1
                    size = elementArray(index)
                    If size > 0 Then
                        ' ps is reused while the vertex count stays the same and reallocated only
                        ' for another polygon size. Entries with a count of 0 draw nothing but
                        ' still advance index.
                        If size <> ps.Length Then
                            ReDim ps(size - 1)
                        End If
                        For k As Integer = 1 To size
                            index = index + 1
                            ps(k - 1) = ptf(elementArray(index))
                        Next
                        g.DrawPolygon(Me.linePen_, ps)
                    End If
                    index = index + 1
                Next
                nodeSize = ModuleFun2.mesh2D_getNodeSize()

                Dim ps2(0) As Point
                ' Entries are node indices already converted by mesh2D_getNodeIndex, so they index
                ' ptf directly and are drawn as open polylines.
                For Each item In Me.listNodeLine_


                    ReDim ps2(item.Length - 1)
                    For k As Integer = 0 To item.Length - 1
                        ps2(k) = ptf(item(k))
                    Next
                    g.DrawLines(Me.nodeIdLinePen_, ps2)
                Next
                ' nodeSize is reused as the last point index. For example, 6 values give 3 points
                ' with k running 0..2, and each pair passes through the same world-to-pixel
                ' transform as the nodes.
                For Each item In Me.listLine_
                    nodeSize = CInt((item.Length / 2) - 1)

                    ReDim ps2(nodeSize)
                    index = 0
                    For k As Integer = 0 To nodeSize
                        ps2(k).X = CInt(Me.startX_ + ((item(index) - Me.xy3_(0)) * Me.zoom_))
                        ps2(k).Y = CInt(Me.startY_ - ((item(index + 1) - Me.xy3_(2)) * Me.zoom_))
                        index += 2
                    Next
                    g.DrawLines(Me.nodeIdLinePen_, ps2)
                Next

                g.Save()
                g.Dispose()
                ' The previous bitmap is disposed before it is replaced, and the picture box is
                ' resized to match the new square image.
                If PictureBox_image.Image IsNot Nothing Then
                    PictureBox_image.Image.Dispose()
                End If
                PictureBox_image.Width = imagesize_int
                PictureBox_image.Height = imagesize_int
                PictureBox_image.Image = img
                GC.Collect()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Enlarges by 1.8×, capped at 10000 (600 → 1080 → 1944 …). The redraw happens only when the
    ''' width changes, so clicks made while at the cap do not redraw.
    ''' </summary>
    Private Sub 放大ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 放大ToolStripMenuItem.Click
        Me.imageSize_ *= 1.8
        If Me.imageSize_ > 10000 Then
            MessageBox.Show("注意,图像已到最大限度,如果还需要放大,请设置显示区域", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.imageSize_ = 10000
        End If

        Dim imagesize_int As Integer = CInt(Me.imageSize_)
        If Me.PictureBox_image.Image Is Nothing OrElse Me.PictureBox_image.Image.Width <> imagesize_int Then
            Me.DrawImage()
        End If
    End Sub


    ''' <summary>
    ''' Writes the nodes through the native routine; a nonzero return is treated as success.
    ''' </summary>
    Private Sub 导出节点ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 导出节点ToolStripMenuItem.Click
        Dim saveFile As New SaveFileDialog
        saveFile.Filter = "*.txt|*.txt"
        saveFile.FileName = "node"
        If saveFile.ShowDialog = DialogResult.OK Then
            Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(saveFile.FileName)
            If ModuleFun2.mesh2D_saveNode(ptr) <> 0 Then
                MessageBox.Show("导出成功", "成功")
            Else
                MessageBox.Show("导出失败", "失败", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
        End If
    End Sub

    ''' <summary>
    ''' zoom_ starts at 0 before any draw, and this guard prevents dividing by it. The last mouse
    ''' pixel is inverted back to world coordinates with the DrawImage mapping.
    ''' </summary>
    Private Sub 获取当前节点IDToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 获取当前节点IDToolStripMenuItem.Click
        If Me.zoom_ > 0.0000000000000001 Then
            Dim x As Double = ((Me.mx_ - Me.startX_) / Me.zoom_) + (xy3_(0))
            Dim y As Double = ((Me.startY_ - Me.my_) / Me.zoom_) + (xy3_(2))
            Dim distance As Double
            Dim index As Integer = ModuleFun2.mesh2D_findNearestNodeID(x, y, distance)
            ' A match counts only within 20 screen pixels, since the world distance is scaled by
            ' zoom_, and only with a nonnegative index.
            If (distance * Me.zoom_ < 20) And (index >= 0) Then
                MessageBox.Show("最近ID为" + index.ToString + ", 距离:" + distance.ToString())
            Else
                MessageBox.Show("获取失败", "失败")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the overlay pen changes colour; mesh edges stay black in linePen_.
    ''' </summary>
    Private Sub 颜色ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 颜色ToolStripMenuItem.Click
        Dim dialog As New ColorDialog()
        dialog.Color = Me.nodeIdLinePen_.Color
        If dialog.ShowDialog = DialogResult.OK Then
            Me.nodeIdLinePen_.Color = dialog.Color
            DrawImage()
        End If
    End Sub

    ''' <summary>
    ''' Removes both kinds of overlay and redraws the plain mesh.
    ''' </summary>
    Private Sub 清空ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 清空ToolStripMenuItem.Click
        listNodeLine_.Clear()
        Me.listLine_.Clear()
        DrawImage()
    End Sub


    '输入连续节点索引
    Private Sub 输入ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 输入ToolStripMenuItem.Click
        ' Takes node IDs separated by commas, at least two of them, and turns them into a polyline
        ' overlay.
        Dim text As String = InputBox("输入连续节点ID,每个ID以都号分隔", , "0,1")
        Dim list() As String = text.Split(","c)
        If list.Length < 2 Then
            MessageBox.Show("输入节点ID个数小于2", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ModuleFun2.mesh2D_getNodeSize()

        Dim id(0) As Integer
        ReDim id(list.Length - 1)
        For i As Integer = 0 To list.Length - 1
            If Not Integer.TryParse(list(i), id(i)) Then
                MessageBox.Show("输入节点ID" + list(i) + "无法识别", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            ' Only negative IDs are rejected here; IDs beyond the mesh are left to
            ' mesh2D_getNodeIndex.
            If id(i) < 0 Then
                MessageBox.Show("输入节点ID" + list(i) + "范围有误", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        Next
        Dim id2(0) As Integer
        ReDim id2(id.Length - 1)

        ' IDs are translated into node indices written into id2. When the call returns False, the
        ' first negative entry in id2 names the unrecognised ID and aborts.
        If Not ModuleFun2.mesh2D_getNodeIndex(id(0), id.Length, id2(0)) Then
            For i As Integer = 0 To id2.Length - 1
                If (id2(i) < 0) Then
                    MessageBox.Show("输入节点ID" & id(i) & "无法识别", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
            Next
        End If

        ' Indices are stored, not IDs, so DrawImage can look up ptf without further translation.
        Me.listNodeLine_.Add(id2)
        DrawImage()
    End Sub

    '输入坐标数组
    Private Sub 输入坐标数值ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 输入坐标数值ToolStripMenuItem.Click
        ' Requires an even count of at least four values, i.e. two or more x, y points, e.g.
        ' "0,0,1,1".
        Dim text As String = InputBox("输入多个坐标值,每个值以都号分隔")
        Dim list() As String = text.Split(","c)
        If (list.Length < 4) Or (list.Length Mod 2) <> 0 Then
            MessageBox.Show("输入坐标值有误", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Dim size As Integer = list.Length - 1
        Dim xy(0) As Double
        ReDim xy(size)
        For i As Integer = 0 To size
            If Not Double.TryParse(list(i), xy(i)) Then
                MessageBox.Show("输入坐标值有误", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        Next
        Me.listLine_.Add(xy)
        DrawImage()
    End Sub

    '倍数
    Private Sub 倍数ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 倍数ToolStripMenuItem.Click
        ' Multiplies imageSize_ by any factor above 0.00001, then clamps to 400..10000. For
        ' example, 600 × 0.5 = 300 becomes 400 with a warning.
        Dim num As Double
        Dim text As String = InputBox("输入缩放系数", "缩放", "1")
        If Double.TryParse(text, num) Then
            If num > 0.00001 Then
                Me.imageSize_ *= num
                If Me.imageSize_ > 10000 Then
                    MessageBox.Show("注意,图像已到最大限度,如果还需要放大,请设置显示区域", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Me.imageSize_ = 10000
                ElseIf Me.imageSize_ < 400 Then
                    MessageBox.Show("注意,图像已经到达最小显示单位", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Me.imageSize_ = 400
                End If
                Dim imagesize_int As Integer = CInt(Me.imageSize_)
                If Me.PictureBox_image.Image Is Nothing OrElse Me.PictureBox_image.Image.Width <> imagesize_int Then
                    Me.DrawImage()
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the global and current ranges and offers the current range for editing as four
    ''' comma-separated values: x min, x max, y min, y max.
    ''' </summary>
    Private Sub 显示范围ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 显示范围ToolStripMenuItem.Click
        '总范围
        Dim xy0_(3) As Double
        '当前范围
        Dim xy1_(3) As Double
        ModuleFun2.mesh2D_getRange(xy0_(0))
        ModuleFun2.mesh2D_getCurrentRange(xy1_(0))
        Dim sb As New System.Text.StringBuilder
        sb.Append("全局 x : [" + xy0_(0).ToString() + ", " + xy0_(1).ToString() + "]" + vbCrLf)
        sb.Append("全局 y : [" + xy0_(2).ToString() + ", " + xy0_(3).ToString() + "]" + vbCrLf)
        sb.Append("当前 x : [" + xy1_(0).ToString() + ", " + xy1_(1).ToString() + "]" + vbCrLf)
        sb.Append("当前 y : [" + xy1_(2).ToString() + ", " + xy1_(3).ToString() + "]")
        Dim text As String = InputBox(sb.ToString(), "显示范围", xy1_(0).ToString() + ", " + xy1_(1).ToString() + ", " + xy1_(2).ToString() + " ," + xy1_(3).ToString())
        Dim list() As String = text.Split(","c)
        If list.Length = 4 Then
            For i As Integer = 0 To 3
                If Not Double.TryParse(list(i), xy1_(i)) Then
                    MessageBox.Show("参数有误:" + list(i), "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
            Next
            ' Rejected only when both spans are zero; a zero span in just one axis is accepted.
            If xy1_(1) = xy1_(0) AndAlso xy1_(3) = xy1_(2) Then
                MessageBox.Show("参数有误", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            ' The new window is stored on the native side, and DrawImage reads it back through
            ' mesh2D_getCurrentRange, so zoom_ is recomputed to fit only that window.
            ModuleFun2.mesh2D_setCurrentRange(xy1_(0))
            Dim imagesize_int As Integer = CInt(Me.imageSize_)
            DrawImage()
        End If
    End Sub

    ''' <summary>
    ''' The pixel position is always recorded, but world coordinates are shown in the title only
    ''' after DrawImage has set isOK_.
    ''' </summary>
    Private Sub PictureBox_image_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox_image.MouseMove
        Me.mx_ = e.X
        Me.my_ = e.Y
        If Me.isOK_ Then
            Dim x As Double = ((Me.mx_ - Me.startX_) / Me.zoom_) + (xy3_(0))
            Dim y As Double = ((Me.startY_ - Me.my_) / Me.zoom_) + (xy3_(2))
            Me.Text = x.ToString + ", " + y.ToString()
        End If
    End Sub

    ''' <summary>
    ''' Writes the elements through the native routine; a nonzero return is treated as success.
    ''' </summary>
    Private Sub 导出单元ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 导出单元ToolStripMenuItem.Click
        Dim saveFile As New SaveFileDialog
        saveFile.Filter = "*.txt|*.txt"
        saveFile.FileName = "element"
        If saveFile.ShowDialog = DialogResult.OK Then
            Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(saveFile.FileName)
            If ModuleFun2.mesh2D_saveElement(ptr) <> 0 Then
                MessageBox.Show("导出成功", "成功")
            Else
                MessageBox.Show("导出失败", "失败", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
        End If
    End Sub

    ''' <summary>
    ''' Shrinks by 1.8×, floored at 400. For example, 600 becomes 333.3, which is clamped to 400
    ''' with a warning.
    ''' </summary>
    Private Sub 缩小ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 缩小ToolStripMenuItem.Click
        Me.imageSize_ /= 1.8
        If Me.imageSize_ < 400 Then
            MessageBox.Show("注意,图像已经到达最小显示单位", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.imageSize_ = 400
        End If
        Dim imagesize_int As Integer = CInt(Me.imageSize_)
        If Me.PictureBox_image.Image Is Nothing OrElse Me.PictureBox_image.Image.Width <> imagesize_int Then
            Me.DrawImage()
        End If
    End Sub
End Class
