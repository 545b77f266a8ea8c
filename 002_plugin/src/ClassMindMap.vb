' Lays out, draws and saves a tree of ClassMindMapNode objects, held both under root and in
' mapNode keyed by id. Saving writes the map settings, then every node's data, then every node's
' links in a second pass. Loading reads in that same order, renumbers ids so the root keeps 0, and
' rebuilds the font-dependent spacing through SetFont. Drawing calls UpdateSize first, then paints
' links, backgrounds, text and expand icons in that order. The per-node helpers share the
' borderPoint_ and linkPoint_ buffers, so each shape must be drawn before the next call overwrites
' them.
Imports System.IO

Public Class ClassMindMap
    Public root As ClassMindMapNode

    ''' <summary>
    ''' Corner radius of node backgrounds. SetFont recomputes it and clamps it to at least 4, and it
    ''' also sets the page margin used in Draw and UpdateSize.
    ''' </summary>
    Private borderRadius_ As Integer = 4
    ''' <summary>
    ''' Twenty-four points, six per corner, filled by GetPoint and reused for every node's
    ''' background polygon.
    ''' </summary>
    Private borderPoint_(23) As Point
    ''' <summary>
    ''' Nine-point buffer shared by the private DrawLinks, DrawCorner and DrawArrow; a curve is
    ''' drawn straight from its current contents.
    ''' </summary>
    Private linkPoint_(8) As Point
    Public penLink As New Pen(New SolidBrush(Color.Black), 2)
    Public penLink8 As New Pen(New SolidBrush(Color.Red), 2)
    Public penLink9 As New Pen(New SolidBrush(Color.Blue), 2)
    Public penLink10 As New Pen(New SolidBrush(Color.DarkGreen), 2)
    Public penLink11 As New Pen(New SolidBrush(Color.FromArgb(147, 82, 226)), 2)
    Public penLink13 As New Pen(New SolidBrush(Color.FromArgb(52, 203, 203)), 2)
    Public penLink16 As New Pen(New SolidBrush(Color.FromArgb(255, 0, 255)), 2)
    Public penLinkMaxOut As New Pen(New SolidBrush(Color.FromArgb(0, 255, 0)), 2)
    ''' <summary>
    ''' Layout spacing. These are defaults that SetFont replaces with values derived from the font.
    ''' </summary>
    Public horInterval As Integer = 66
    Public verInterval As Integer = 16
    ''' <summary>
    ''' Next id that CreateNode hands out. ResetId sets it to one past the highest renumbered id.
    ''' </summary>
    Private id_ As Integer = 0 '节点的唯一命名ID
    Private sOpen_ As Bitmap = Nothing '展开的图案
    Private sClose_ As Bitmap = Nothing '关闭的图案
    ''' <summary>
    ''' Side length in pixels of the square expand/collapse icons built by UpdateSwicth. It is also
    ''' added to the bitmap width in Draw.
    ''' </summary>
    Public sWidth As Integer = 12
    Public sNode As ClassMindMapNode '存储于文件中用以解析
    Public textFont As Font
    Public backColor As Color = Color.FromArgb(255, 255, 255)
    Public mapNode As New Dictionary(Of Integer, ClassMindMapNode)

    ''' <summary>
    ''' Field order must match ReadData exactly. Only penLink's colour and width are stored, and
    ''' textFont must already be set.
    ''' </summary>
    Public Sub WriteData(ByRef fw As FileStream)
        WriteInteger(sWidth, fw)
        WriteColor(backColor, fw)
        WriteColor(penLink.Color, fw)
        WriteDouble(penLink.Width, fw)
        WriteString(textFont.FontFamily.Name, fw)
        WriteDouble(textFont.Size, fw)
        WriteInteger(mapNode.Count, fw)
        For Each iNode As KeyValuePair(Of Integer, ClassMindMapNode) In mapNode
            iNode.Value.WriteData(fw)
        Next

        ' Link data is written in a separate pass, so on load every node already exists in mapNode
        ' before any links are resolved.
        For Each iNode As KeyValuePair(Of Integer, ClassMindMapNode) In mapNode
            iNode.Value.WriteDataNet(fw)
        Next
    End Sub

    ''' <summary>
    ''' FileMode.Create overwrites an existing file. Any exception, including one from
    ''' root.WriteMarkDown, makes the function return False.
    ''' </summary>
    Public Function WriteMarkDown(f As String) As String
        Try
            Dim fs As New FileStream(f, FileMode.Create)
            Dim fw As New StreamWriter(fs)
            Me.root.WriteMarkDown(fw)
            fw.Close()
            fs.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Sub ReadData(ByRef fr As FileStream)
        ' Assumes root is already set. The old tree and index are emptied before the stream is
        ' read.
        Me.root.nodes.Clear()
        mapNode.Clear()
        sWidth = ReadInteger(fr)
        backColor = ReadColor(fr)
        ' Only the default link pen is restored; the per-type pens keep their current values.
        penLink = New Pen(New SolidBrush(ReadColor(fr)), ReadDouble(fr))

        Dim fo As New Font(ReadString(fr), ReadDouble(fr))
        ' SetFont also recomputes borderRadius_, verInterval and horInterval. sWidth may have
        ' changed above, but the icon bitmaps are only rebuilt by UpdateSwicth.
        SetFont(fo)

        Dim alln As Integer = ReadInteger(fr)
        For i = 1 To alln '先读取节点信息
            Dim inode As New ClassMindMapNode
            inode.ReadData(fr)
            inode.main = Me
            ' Adding a node throws if two stored nodes share an id.
            mapNode.Add(inode.id, inode)
        Next

        ' Nodes are visited in the order they were added, which mirrors the second loop in
        ' WriteData.
        For Each iNode As KeyValuePair(Of Integer, ClassMindMapNode) In mapNode
            iNode.Value.ReadDataNet(fr)
        Next

        ResetId()
        ' The node stored with id 0 becomes the root. Without one, this lookup throws.
        Me.root = mapNode(0)
        root.UpdateVisible()
    End Sub

    ''' <summary>
    ''' Compacts ids: the root keeps 0 and the others get 1, 2, … in enumeration order. For example,
    ''' ids {0, 5, 9} become {0, 1, 2}, and id_ ends at 3.
    ''' </summary>
    Private Sub ResetId()
        Dim mtemp As New Dictionary(Of Integer, ClassMindMapNode)
        id_ = 1
        For Each iNode As KeyValuePair(Of Integer, ClassMindMapNode) In mapNode
            If iNode.Value.id = 0 Then
                mtemp.Add(0, iNode.Value)
            Else
                mtemp.Add(id_, iNode.Value)
                iNode.Value.id = id_
                id_ += 1
            End If
        Next
        mapNode = Nothing
        mapNode = mtemp
    End Sub

    ''' <summary>
    ''' 所有节点均设置为加大输入或者加大输出历史记录
    ''' </summary>
    ''' <param name="ty">知道取值范围就行</param>
    Public Sub SetAllNodeType(ty As MapNodeType_E)
        For Each iNode As KeyValuePair(Of Integer, ClassMindMapNode) In mapNode
            iNode.Value.type = ty
        Next
        ' Resetting to Nothing_E also drops each node's input and output connections and its
        ' otherStr entries.
        If ty = MapNodeType_E.Nothing_E Then
            For Each iNode As KeyValuePair(Of Integer, ClassMindMapNode) In mapNode
                iNode.Value.inputNode.Clear()
                iNode.Value.outputNode.Clear()
                iNode.Value.otherStr.Clear()
            Next
        End If
    End Sub

    ''' <summary>
    ''' 分配节点，但是其他参数需要自己赋值
    ''' 同时将节点入库
    ''' </summary>
    ''' <returns></returns>
    Public Function CreateNode() As ClassMindMapNode
        Dim node As New ClassMindMapNode
        node.main = Me
        ' Ids come from the counter and are never reused within a session. The caller still has to
        ' attach the node to the tree.
        node.id = id_ : id_ += 1
        mapNode.Add(node.id, node)
        Return node
    End Function

    ''' <summary>
    ''' 返回鼠标位置所在的节点
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    Public Function FindNodeByPosition(x As Integer, y As Integer) As ClassMindMapNode
        ' Negative coordinates return Nothing without searching. Otherwise the hit test is
        ' delegated to the root's tree.
        If x < 0 Or y < 0 Then
            Return Nothing
        Else
            Return root.FindNode(x, y)
        End If
    End Function

    Public Sub SetFont(ByRef f As Font)
        textFont = f : Dim bmp As New Bitmap(1, 1)
        Dim g = Graphics.FromImage(bmp) : SetHQForGraph(g)
        ' The radius is a third of the height of a measured "H". For example, a height of 15 gives
        ' 5, which yields verInterval = 10 + 10 = 20 and horInterval = 40 + 10 = 50. The caps of
        ' 16 and 66 only apply to large fonts; radius 10 gives 36 and 86.
        borderRadius_ = g.MeasureString("H", f).Height \ 3
        g.Dispose()
        bmp.Dispose()
        If borderRadius_ < 4 Then borderRadius_ = 4
        verInterval = Math.Min(borderRadius_ * 2, 16) + borderRadius_ * 2
        horInterval = Math.Min(borderRadius_ * 8, 66) + borderRadius_ * 2
    End Sub

    Public Function Draw(Optional flag As Boolean = True) As Bitmap
        UpdateSize()
        ' An empty layout returns Nothing instead of a bitmap.
        If root.width = 0 Or root.height = 0 Then Return Nothing

        ' The margin is (r + 8) on each side, matching the root position set in UpdateSize; r = 5
        ' gives 26 pixels in total. sWidth leaves extra room on the right for the icons.
        Dim addnum As Integer = (borderRadius_ + 8) * 2
        Dim bmp As New Bitmap(root.width + addnum + sWidth, root.height + addnum + 16)
        Dim g = Graphics.FromImage(bmp)

        g.Clear(backColor)

        SetHQForGraph(g)
        ' Links are painted first so that backgrounds and text cover the line ends. Icons are
        ' drawn last and only when flag is True.
        root.DrawLinks(g)
        root.DrawBack(g)
        root.DrawStr(g)
        If flag Then root.DrawSwitch(g)
        g.Save()
        g.Dispose()

        ' The caller owns the returned bitmap and is responsible for disposing it.
        Draw = bmp
    End Function

    Public Sub UpdateSize()
        ' A 1×1 bitmap supplies a Graphics object for text measurement only.
        Dim bmp As New Bitmap(1, 1)
        Dim g = Graphics.FromImage(bmp)
        SetHQForGraph(g)

        root.posX = borderRadius_ + 8 '左上角的点坐标，x，y
        root.posY = root.posX '游标
        root.UpdateSize(horInterval, verInterval, g)
        ' Sizes must be computed before positions, because UpdateNodePosition uses the widths and
        ' heights set by UpdateSize.
        root.UpdateNodePosition(horInterval, verInterval, borderRadius_)

        root.textX = root.posX
        ' Root text alignment: style 0 places it at the top and style 2 at the bottom. Any other
        ' style centres it; for example, height 40 and textH 20 give textY = posY + 10.
        Select Case root.style
            Case 0
                root.textY = root.posY
            Case 2
                root.textY = root.posY + root.height - root.textH
            Case Else
                If root.textH < root.height Then
                    root.textY = root.posY + (root.height - root.textH) \ 2
                Else
                    root.textY = root.posY
                End If
        End Select
        g.Dispose()
        bmp.Dispose()
    End Sub

    ''' <summary>
    ''' Writes six points starting at index i, at angles r, r+π/10, … r+π/2. Each point is offset
    ''' from (x, y) by borderRadius_ scaled by math_cos and math_sin of the angle.
    ''' </summary>
    Private Sub GetPoint(x As Integer, y As Integer, r As Double, i As Integer)
        For ii = 0 To 5
            borderPoint_(ii + i).X = x - math_cos(r) * borderRadius_
            borderPoint_(ii + i).Y = y - math_sin(r) * borderRadius_
            r = r + Math.PI / 10
        Next
    End Sub

    Public Sub DrawBack(ByRef g As Graphics, ByRef node As ClassMindMapNode)
        Dim x As Integer = node.textW + node.textX
        Dim y As Integer = node.textH + node.textY
        ' The four calls start at 0, π/2, π and 3π/2 and fill indices 0–5, 6–11, 12–17 and 18–23,
        ' one group per corner of the text box. This gives one closed 24-point outline.
        GetPoint(node.textX, node.textY, 0, 0)
        GetPoint(x, node.textY, Math.PI / 2, 6)
        GetPoint(x, y, Math.PI, 12)
        GetPoint(node.textX, y, Math.PI / 2 * 3, 18)

        If node.isFillBack Then g.FillPolygon(node.backColor, borderPoint_)
        If node.isShowBorder Then g.DrawPolygon(node.borderPen, borderPoint_)
    End Sub

    ''' <summary>
    ''' 画节点输入输入的连接线，不包括箭头
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="x1">起始点X</param>
    ''' <param name="y1">起始点Y</param>
    ''' <param name="x2">结束点X</param>
    ''' <param name="y2">结束点Y</param>
    ''' <param name="node">将要画的节点</param>
    Public Sub DrawLinks(ByRef g As Graphics, x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer,
                         node As ClassMindMapNode)
        ' Picks the pen by node type. Typed layers get an arrow at the curve's midpoint; any other
        ' type gets a plain curve. DoubleLayer nodes also connect their extra inputs.
        Select Case node.type
            Case MapNodeType_E.WeightLayer_E
                DrawLinks(g, x1, y1, x2, y2, penLink8, True)
            Case MapNodeType_E.Quadratic_E
                DrawLinks(g, x1, y1, x2, y2, penLink13, True)
            Case MapNodeType_E.DirectLayer_E
                DrawLinks(g, x1, y1, x2, y2, penLink9, True)
            Case MapNodeType_E.DoubleLayer_E
                DrawLinks(g, x1, y1, x2, y2, penLink10, True)
                DrawMulLink(g, penLink10, node)
            Case MapNodeType_E.OutputLayer_E
                DrawLinks(g, x1, y1, x2, y2, penLink16, True)
            Case MapNodeType_E.SampleLayer_E
                DrawLinks(g, x1, y1, x2, y2, penLink11, True)
            Case MapNodeType_E.MaxoutLayer_E
                DrawLinks(g, x1, y1, x2, y2, penLinkMaxOut, True)
            Case Else
                DrawLinks(g, x1, y1, x2, y2, penLink, False)
        End Select
    End Sub

    Private Sub DrawLinks(ByRef g As Graphics, x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, ByRef p As Pen,
                          arrow As Boolean, Optional xyisChange As Boolean = False)
        ' In the normal case, point i sits at x1 + i·(x2−x1)/9, since cun + 4 equals 8i/9. For
        ' example, x1 = 0 and x2 = 90 give 10, 20, … 70 for points 1–7, and point 8 is pinned at
        ' 90.
        Dim xun As Double = (x2 - x1) / 8
        Dim yun As Double = (y2 - y1) / 2
        Const kxun As Double = 8 / 9
        Dim cun As Double = -4 + kxun

        ''下面是曲线函数的计算值,由于是对称的，所以就不计算后面的了，省去1/2的计算客气
        Dim vitem() As Double = {0, 0.00396179567159, 0.0232146328906, 0.12993833825732,
            0.58267834994112, 1.41732165005887, 1.87006166174267, 1.97678536710939}

        ' The swapped mode steps evenly in Y and uses the table for X. This produces vertical
        ' S-curves, which DrawMulLink uses for inputs above or below a node.
        If xyisChange Then
            xun = (y2 - y1) / 8
            yun = (x2 - x1) / 2

            For i As Integer = 1 To 7
                linkPoint_(i).Y = y1 + (cun + 4) * xun
                linkPoint_(i).X = x1 + vitem(i) * yun
                cun = cun + kxun
            Next
            linkPoint_(0).X = x1 : linkPoint_(0).Y = y1
            linkPoint_(8).X = x2 : linkPoint_(8).Y = y2


            If arrow Then
                ' k is the slope of the curve at point 5, taken from the tanh derivative. The
                ' arrow's far point extends 1000 units down or up depending on whether y1 < y2.
                Dim k As Double = -(yun * (Math.Pow(Math.Tanh((y1 - linkPoint_(5).Y) / xun + 4), 2) - 1)) / xun 'tanh的导数，添加负号是要和之前的反向

                If x1 < x2 Then
                    If y1 < y2 Then
                        DrawArrow(g, p, linkPoint_(5).X, linkPoint_(5).Y, linkPoint_(5).X + k * 1000, linkPoint_(5).Y + 1000)
                    Else
                        DrawArrow(g, p, linkPoint_(5).X, linkPoint_(5).Y, linkPoint_(5).X - k * 1000, linkPoint_(5).Y - 1000)
                    End If
                Else
                    If y1 < y2 Then
                        DrawArrow(g, p, linkPoint_(5).X, linkPoint_(5).Y, linkPoint_(5).X + k * 1000, linkPoint_(5).Y + 1000)
                    Else
                        DrawArrow(g, p, linkPoint_(5).X, linkPoint_(5).Y, linkPoint_(5).X - k * 1000, linkPoint_(5).Y - 1000)
                    End If
                End If
            Else
                g.DrawCurve(p, linkPoint_)
            End If
        Else
            For i As Integer = 1 To 7
                linkPoint_(i).X = x1 + (cun + 4) * xun
                ' Each Y is vitem(i) times half the vertical distance. The table rises from 0
                ' toward 2, carrying the curve from y1 to near y2.
                linkPoint_(i).Y = y1 + vitem(i) * yun
                cun = cun + kxun
            Next
            linkPoint_(0).X = x1 : linkPoint_(0).Y = y1
            linkPoint_(8).X = x2 : linkPoint_(8).Y = y2

            If arrow Then
                ' Slope dy/dx at point 5. The point 1000 units along it only supplies the
                ' direction for the arrow at point 5.
                Dim k As Double = -(yun * (Math.Pow(Math.Tanh((x1 - linkPoint_(5).X) / xun + 4), 2) - 1)) / xun
                DrawArrow(g, p, linkPoint_(5).X, linkPoint_(5).Y, linkPoint_(5).X + 1000, linkPoint_(5).Y + k * 1000)
            Else
                g.DrawCurve(p, linkPoint_)
            End If
        End If
    End Sub

    ''' <summary>
    ''' 连接多个节点，或者合并多个节点
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="pen"></param>
    ''' <param name="node"></param>
    Private Sub DrawMulLink(ByRef g As Graphics, ByRef pen As Pen, ByRef node As ClassMindMapNode)
        ' Extra inputs start at index 1, so input 0 gets no link here. Links attach at the
        ' horizontal centre of the node, on the top or bottom of its background.
        Dim xb As Integer = node.textX + node.textW \ 2
        Dim yt As Integer = node.backY
        Dim yb As Integer = node.backY + node.backH

        For ii As Integer = 1 To node.inputNode.Count - 1
            Dim iNode As ClassMindMapNode = node.inputNode(ii)
            Dim xt2 As Integer = iNode.backX + iNode.backW \ 2
            Dim yt2 As Integer = iNode.backY
            Dim yb2 As Integer = iNode.backY + iNode.backH
            Dim wih As Integer = 16 '箭头图案的宽度的一半
            ' The 16-pixel clearance is dropped when the right edge of one box lies inside the
            ' other's horizontal span. For example, node backX 100 width 50 and input backX 130
            ' width 60 give wih = 0.
            If node.backX < iNode.backX + iNode.backW And node.backX + node.backW > iNode.backX + iNode.backW Then
                wih = 0
            ElseIf iNode.backX < node.backX + node.backW And iNode.backX + iNode.backW > node.backX + node.backW Then
                wih = 0
            End If
            ' An input clearly above links its bottom to the node's top, and one clearly below
            ' links its top to the node's bottom. When the two overlap vertically, the link goes
            ' around underneath instead.
            If yb2 + wih < yt Then
                '上面句节点
                DrawLinks(g, xt2, yb2, xb, yt, pen, True, True)
            ElseIf yt2 > wih + yb Then
                '下面有节点
                DrawLinks(g, xt2, yt2, xb, yb, pen, True, True)
            Else
                '混杂
                Dim xm As Integer = (xb + xt2) \ 2
                ' Both corners meet 16 pixels below the lower of the two boxes, halfway between
                ' their centres. A horizontal arrow is drawn there, its side chosen by which box
                ' is further right.
                Dim ym As Integer = Math.Max(yb, yb2) + 16
                DrawCorner(g, pen, xb, yb, xm, ym)
                DrawCorner(g, pen, xt2, yb2, xm, ym)
                If xt2 > xb Then
                    Draw_Arrow(g, xm - xb, ym, xm, ym, 12, 16, pen, False)
                Else
                    Draw_Arrow(g, xm + xb, ym, xm, ym, 12, 16, pen, False)
                End If
            End If
        Next
    End Sub

    Private Sub DrawCorner(ByRef g As Graphics, ByRef p As Pen, x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        ' X follows xFrac and Y follows yFrac, so the curve starts near vertical at (x1,y1) and ends
        ' near horizontal at (x2,y2).
        Dim xFrac() As Double = {0, 0.0103092783505155, 0.0309278350515464, 0.0652920962199313,
            0.161512027491409, 0.343642611683849, 0.54639175257732, 0.769759450171821, 1}
        ' yFrac dips slightly below 0 at index 6, so the curve passes just beyond y2 before
        ' settling on it.
        Dim yFrac() As Double = {1, 0.705314009661836, 0.439613526570048, 0.231884057971014,
            0.0724637681159421, 0.0099538901238647, -0.00194365577004036, 0, 0}
        Dim xun As Double = (x2 - x1)
        Dim yun As Double = (y1 - y2)
        Dim i As Integer
        For i = 0 To 8
            linkPoint_(i).X = x1 + xun * xFrac(i)
            ' For example, from (0, 100) to (90, 116), point 4 is at x = 14.5 and y = 116 − 16 ×
            ' 0.0725 ≈ 114.8.
            linkPoint_(i).Y = y2 + yun * yFrac(i)
        Next
        g.DrawCurve(p, linkPoint_)
    End Sub

    Private Sub DrawArrow(ByRef g As Graphics, ByRef p As Pen, x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        ' Draws whatever linkPoint_ currently holds, so the caller must fill it first. The arrow
        ' call receives the far point before the curve point.
        g.DrawCurve(p, linkPoint_)
        Draw_Arrow(g, x2, y2, x1, y1, 12, 16, p, False)
    End Sub

    Public Sub DrawSwitch(ByRef g As Graphics, ByRef node As ClassMindMapNode)
        node.nodesX = node.textW + node.textX + borderRadius_
        ' The icon is placed borderRadius_ to the right of the text and centred vertically; Width
        ' serves as the height because the bitmap is square. UpdateSwicth must have run first.
        node.nodesY = node.textY + (node.textH - sOpen_.Width) \ 2
        ' Collapsed nodes show sOpen_ and expanded nodes show sClose_.
        If node.hideNodes Then
            g.DrawImage(sOpen_, node.nodesX, node.nodesY)
        Else
            g.DrawImage(sClose_, node.nodesX, node.nodesY)
        End If
    End Sub

    ''' <summary>
    ''' 默认值已经设定好了。只有宽度led值改变之后调用
    ''' </summary>
    Public Sub UpdateSwicth()
        '在更新之前需要先销毁之前的bitmap，否则会出现资源的占用，最后导致没有内存可以开辟空间
        If sOpen_ IsNot Nothing Then
            sOpen_.Dispose()
            sClose_.Dispose()
        End If

        Dim wid As Integer = sWidth
        sOpen_ = New Bitmap(wid, wid)
        Dim g = Graphics.FromImage(sOpen_)
        Dim p As New Pen(Brushes.Black, 2)
        g.Clear(backColor) '注意BACK要和背景的颜色搭配，只有RGB=255，不然就会出现一个黑黑的缺口
        SetHQForGraph(g)
        g.DrawEllipse(p, 1, 1, wid - 2, wid - 2)
        g.DrawLine(p, 1, wid \ 2, wid - 1, wid \ 2)
        g.Save()

        ' sClose_ is cloned before the vertical stroke is added. It keeps only the horizontal bar,
        ' while the stroke is drawn on sOpen_ through g.
        sClose_ = sOpen_.Clone
        g.DrawLine(p, wid \ 2, 1, wid \ 2, wid - 1)

        GC.Collect() '清理内存
    End Sub

    ''' <summary>
    ''' Produces "R,G,B" without alpha; for example, Color.FromArgb(147, 82, 226) gives
    ''' "147,82,226".
    ''' </summary>
    Public Function ColorToStr(ByRef c As Color) As String
        Dim str(4) As String
        str(0) = c.R.ToString
        str(1) = ","
        str(2) = c.G.ToString
        str(3) = ","
        str(4) = c.B.ToString
        Return String.Concat(str)
    End Function

    Public Function ColorFromStr(ByRef s As String) As Color
        Dim stemp() As String = s.Split(",")
        ' Relies on implicit string-to-integer conversion. Fewer than three parts or non-numeric
        ' text throws. The result is always opaque.
        Return Color.FromArgb(stemp(0), stemp(1), stemp(2))
    End Function
End Class
