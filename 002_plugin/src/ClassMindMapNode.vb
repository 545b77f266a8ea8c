' Each instance is one node of a mind-map tree: it holds its children, its parent and a reference
' to the owning map, and the map supplies the font, the shared node lookup and the drawing
' helpers. Saving and loading take two passes: WriteData and ReadData handle a node's own fields,
' and WriteDataNet and ReadDataNet handle its links as ids. ReadDataNet therefore needs every node
' already registered in main.mapNode. Layout is also two-stage: UpdateSize computes subtree sizes
' bottom-up, and UpdateNodePosition then places children top-down using those sizes, before the
' Draw methods and hit tests run.
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices

Public Class ClassMindMapNode
    ''' <summary>
    ''' Id 0 marks the root, and WriteDataNet and ReadDataNet skip the parent id for it.
    ''' </summary>
    Public id As Integer = 0
    Public father As ClassMindMapNode = Nothing
    Public main As ClassMindMap = Nothing
    Public nodes As New List(Of ClassMindMapNode)
    Public hideNodes As Boolean = False
    ''' <summary>
    ''' In UpdateNodePosition, a child with style 0 puts its text at the top of its block, 2 at the
    ''' bottom, and any other value centres it vertically.
    ''' </summary>
    Public style As Byte = 1 '0:左对齐  1:居中  2:右对齐
    Public isVisible As Boolean = True
    Public name As String
    Public type As MapNodeType_E = MapNodeType_E.Nothing_E
    Public repeatNum As Byte = 0 '重复执行次数
    Public text As String = "" 'Node的瞬时显示内容

    Public textColor As SolidBrush = Brushes.Black
    Public backColor As SolidBrush = New SolidBrush(Color.FromArgb(203, 209, 205))
    Public isFillBack As Boolean = True
    Public borderPen As Pen = New Pen(Brushes.Gray, 2)
    Public isShowBorder As Boolean = False

    Public textW As Integer  '文本长度、宽度
    Public textH As Integer
    Public textX As Integer  '文本插入的坐标
    Public textY As Integer  '文本插入的坐标
    ''' <summary>
    ''' Set by UpdateSize and used by UpdateNodePosition as the downward offset of the child column
    ''' when this node's text is taller than its stacked children.
    ''' </summary>
    Private diffH_ As Integer = 0  '背景高度比文字高度不同的一半

    Public width As Integer '背景的长与宽
    Public height As Integer
    Public posX As Integer  '背景的位置
    Public posY As Integer  '背景的位置
    Public nodesX As Integer '子节点开关图标的位置
    Public nodesY As Integer
    Public backX As Integer  '背景的位置
    Public backY As Integer
    Public backW As Integer
    Public backH As Integer

    Public inputNode As New List(Of ClassMindMapNode) '被其他节点连接的点，最多2个
    Public outputNode As New HashSet(Of ClassMindMapNode) '连接其他节点的连接点
    Public otherStr As New List(Of String) '其他字符串
    ''' <summary>
    ''' Depth-first search that tests this node first, then each child's subtree in order; a node
    ''' with no otherStr entries never matches.
    ''' </summary>
    Public Function FindNodeByOther0(ByRef name As String) As ClassMindMapNode
        If otherStr.Count <> 0 AndAlso otherStr(0) = name Then Return Me
        Dim n As ClassMindMapNode = Nothing
        For Each nn In nodes
            n = nn.FindNodeByOther0(name)
            If n IsNot Nothing Then Return n
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Unlike FindNodeByOther0, this never matches the node itself, only descendants, in
    ''' depth-first order.
    ''' </summary>
    Public Function FindNodeByName(ByRef name As String) As ClassMindMapNode
        Dim n As ClassMindMapNode = Nothing
        For Each nn In nodes
            If nn.name = name Then Return nn
            n = nn.FindNodeByName(name)
            If n IsNot Nothing Then Return n
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' An absent node returns nodes.Count, one past the last index; with three children that value
    ''' is 3.
    ''' </summary>
    Public Function GetNodeIndex(n As ClassMindMapNode) As Integer
        Dim i As Integer = 0
        For Each nn In nodes
            If nn Is n Then Return i
            i += 1
        Next
        Return i
    End Function


    ''' <summary>
    ''' The field order here must match ReadData exactly, because the stream has no tags; the border
    ''' width is stored as a double.
    ''' </summary>
    Public Sub WriteData(ByRef fw As IO.FileStream)
        fw.WriteByte(style)
        fw.WriteByte(type)
        Call WriteInteger(id, fw)
        Call WriteString(name, fw)
        Call WriteString(text, fw)
        Call WriteBoolean(hideNodes, fw)
        Call WriteBoolean(isFillBack, fw)
        Call WriteBoolean(isShowBorder, fw)
        Call WriteColor(textColor.Color, fw)
        Call WriteColor(backColor.Color, fw)
        Call WriteColor(borderPen.Color, fw)
        Call WriteDouble(borderPen.Width, fw)
        Call WriteInteger(otherStr.Count, fw)
        For i As Integer = 0 To otherStr.Count - 1 Step 1
            Call WriteString(otherStr(i), fw)
        Next
    End Sub
    ''' <summary>
    ''' Writes this node as a level-one heading and every descendant as a bullet, including
    ''' descendants of collapsed nodes.
    ''' </summary>
    Public Sub WriteMarkDown(ByRef fw As System.IO.StreamWriter)
        fw.WriteLine("# " + text)
        For Each nn In nodes
            nn.WriteMarkDown(fw, "")
        Next
        fw.Flush()
    End Sub
    ''' <summary>
    ''' Each level adds four spaces of indent, so a grandchild of the heading is written as four
    ''' spaces followed by "- text".
    ''' </summary>
    Private Sub WriteMarkDown(ByRef fw As System.IO.StreamWriter, ByRef tip As String)
        fw.WriteLine(tip + "- " + text)
        Dim n2 As String = tip + "    "
        For Each nn In nodes
            nn.WriteMarkDown(fw, n2)
        Next
        fw.Flush()
    End Sub
    ''' <summary>
    ''' A nonzero id means a non-root node, so the parent id comes first; the three counts precede
    ''' the id lists so that ReadDataNet knows each loop length.
    ''' </summary>
    Public Sub WriteDataNet(ByRef fw As IO.FileStream)
        If id Then Call WriteInteger(father.id, fw)
        Call WriteInteger(nodes.Count, fw)
        Call WriteInteger(inputNode.Count, fw)
        Call WriteInteger(outputNode.Count, fw)
        For Each nn In nodes
            Call WriteInteger(nn.id, fw)
        Next
        For Each nn In inputNode
            Call WriteInteger(nn.id, fw)
        Next
        For Each nn In outputNode
            Call WriteInteger(nn.id, fw)
        Next
    End Sub
    ''' <summary>
    ''' Entries are appended to otherStr, so this expects a fresh node whose list is still empty.
    ''' </summary>
    Public Sub ReadData(ByRef fr As IO.FileStream)
        style = fr.ReadByte
        type = fr.ReadByte
        id = ReadInteger(fr)
        name = ReadString(fr)
        text = ReadString(fr)
        hideNodes = ReadBoolean(fr)
        isFillBack = ReadBoolean(fr)
        isShowBorder = ReadBoolean(fr)
        textColor = New SolidBrush(ReadColor(fr))
        backColor = New SolidBrush(ReadColor(fr))
        borderPen = New Pen(New SolidBrush(ReadColor(fr)), ReadDouble(fr))
        Dim count As Integer = ReadInteger(fr)
        For i As Integer = 1 To count Step 1
            otherStr.Add(ReadString(fr))
        Next

    End Sub
    ''' <summary>
    ''' Needs id already filled by ReadData and every referenced id present in main.mapNode; the
    ''' child, input and output lists are appended to in stored order.
    ''' </summary>
    Public Sub ReadDataNet(ByRef fr As IO.FileStream)
        If id Then
            father = main.mapNode(ReadInteger(fr))
        Else
            id = 0 '设置Root的ID
        End If
        Dim ncount1 As Integer = ReadInteger(fr)
        Dim ncount2 As Integer = ReadInteger(fr)
        Dim ncount3 As Integer = ReadInteger(fr)
        For i As Integer = 1 To ncount1 Step 1
            nodes.Add(main.mapNode(ReadInteger(fr)))
        Next
        For i As Integer = 1 To ncount2 Step 1
            inputNode.Add(main.mapNode(ReadInteger(fr)))
        Next
        For i As Integer = 1 To ncount3 Step 1
            outputNode.Add(main.mapNode(ReadInteger(fr)))
        Next
    End Sub

    ''' <summary>
    ''' The child takes this node's style, and children without input links are kept ahead of those
    ''' with them. For example, with children [A without inputs, B with inputs], adding C without
    ''' inputs inserts it before B, giving [A, C, B]. The result is True only when an insert
    ''' happens, and False when the node is appended.
    ''' </summary>
    Public Function AddNode(ByRef node As ClassMindMapNode) As Boolean
        node.father = Me
        node.style = style
        If nodes.Count = 0 Or node.inputNode.Count Then
            nodes.Add(node)
        Else
            If nodes(nodes.Count - 1).inputNode.Count = 0 Then
                nodes.Add(node)
            Else
                For i As Integer = 0 To nodes.Count - 1 Step 1
                    If nodes(i).inputNode.Count Then
                        nodes.Insert(i, node)
                        Return True
                    End If
                Next
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Adds descendants but not this node, and the set stops a node from being visited twice.
    ''' </summary>
    Public Sub GetAllNodes(ByRef setNode As HashSet(Of ClassMindMapNode))
        For Each n In nodes
            If Not setNode.Contains(n) Then
                setNode.Add(n)
                n.GetAllNodes(setNode)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Breadth-first walk from this node over both child and output links, with the set stopping
    ''' repeats. Each reached node, including nodes reached only through output links, is then
    ''' unhooked from its own parent's lists and dropped from main.mapNode by id.
    ''' </summary>
    Public Sub Delete()
        Dim lnNode As New HashSet(Of ClassMindMapNode)
        Dim listN As New List(Of ClassMindMapNode)
        listN.Add(Me)
        lnNode.Add(Me)
        Dim i As Integer
        i = 0
        While i < listN.Count
            For Each n In listN(i).nodes
                If Not lnNode.Contains(n) Then
                    lnNode.Add(n)
                    listN.Add(n)
                End If
            Next
            For Each n In listN(i).outputNode
                If Not lnNode.Contains(n) Then
                    lnNode.Add(n)
                    listN.Add(n)
                End If
            Next
            i += 1
        End While
        For Each n0 In listN
            n0.father.nodes.Remove(n0)
            n0.father.outputNode.Remove(n0)
            main.mapNode.Remove(n0.id)
        Next
    End Sub
    ''' <summary>
    ''' Searches descendants only, never this node, depth-first.
    ''' </summary>
    Public Function FindByType(tp As MapNodeType_E) As ClassMindMapNode
        Dim n As ClassMindMapNode = Nothing
        For Each nn In nodes
            If nn.type = tp Then Return nn
            n = nn.FindByType(tp)
            If n IsNot Nothing Then Return n
        Next
        Return n
    End Function

    ''' <summary>
    ''' Matches this node itself but does not search inside a collapsed subtree.
    ''' </summary>
    Public Function FindNode(f As Integer) As ClassMindMapNode
        If id = f Then Return Me
        If hideNodes Or nodes.Count = 0 Then Return Nothing
        Dim n As ClassMindMapNode = Nothing
        For Each nn In nodes
            n = nn.FindNode(f)
            If n IsNot Nothing Then Return n
        Next
        Return n
    End Function
    ''' <summary>
    ''' First rejects points outside this subtree's box (posX, posY, width, height). Left of the
    ''' text's right edge, only the text's row counts as a hit; further right, the search goes into
    ''' the children unless they are collapsed.
    ''' </summary>
    Public Function FindNode(x As Integer, y As Integer) As ClassMindMapNode
        If x < posX Or isVisible = False Then Return Nothing
        If x > posX + width Then Return Nothing
        If y < posY Then Return Nothing
        If y > posY + height Then Return Nothing
        If x < textX + textW Then
            If y > textY And y < textY + textH Then
                Return Me
            End If
        Else
            If hideNodes = False Then
                Dim n As ClassMindMapNode = Nothing
                For Each nn In nodes
                    n = nn.FindNode(x, y)
                    If n IsNot Nothing Then Return n
                Next
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Empty text is measured as "H", so an empty node still gets a line height; width is clamped
    ''' to at least 8.
    ''' </summary>
    Public Sub UpdateTextSize(ByRef g As Graphics)
        If text = "" Then
            Dim s As SizeF = g.MeasureString("H", main.textFont)
            textW = s.Width
            textH = s.Height
        Else
            Dim s As SizeF = g.MeasureString(text, main.textFont)
            textW = s.Width
            textH = s.Height
        End If
        If textW < 8 Then textW = 8
    End Sub
    ''' <summary>
    ''' With children, height is the sum of child heights plus gaps: heights 20 and 30 with
    ''' verInterval 10 give 50. Width is the widest child plus horInterval plus this node's text
    ''' width.
    ''' </summary>
    Public Sub UpdateSize(horInterval As Integer, verInterval As Integer, ByRef g As Graphics)
        UpdateTextSize(g)
        If nodes.Count = 0 Or hideNodes Then
            width = textW
            height = textH
            diffH_ = 0
        Else
            width = 0
            height = 0
            For Each n In nodes
                n.UpdateSize(horInterval, verInterval, g)
                If n.width > width Then width = n.width
                height += n.height + verInterval
            Next
            height -= verInterval
            width += horInterval + textW
            ' When the text is taller than the children, for example textH 20 over a single child
            ' of height 12, diffH_ is 4 and height becomes 20.
            If height < textH Then
                diffH_ = (textH - height) \ 2
                height = textH
            Else
                diffH_ = 0
            End If
        End If
        ' Extra rows for input links: two inputs add (2-1)*16+4 = 20.
        If inputNode.Count Then
            height += (inputNode.Count - 1) * 16 + 4   'INP节点行距'
        End If
    End Sub
    ''' <summary>
    ''' Returns the height without the extra input-link rows that UpdateSize added.
    ''' </summary>
    Public Function GetHeight() As Integer
        If inputNode.Count Then Return height - ((inputNode.Count - 1) * 16 + 4)
        Return height
    End Function

    ''' <summary>
    ''' The caller must set this node's posX, posY, textX and textY first, and UpdateSize must have
    ''' run. The background is the text box grown by r on every side. Children stack in a column to
    ''' the right of the text, each one starting verInterval below the previous child's full height.
    ''' </summary>
    Public Sub UpdateNodePosition(horInterval As Integer, verInterval As Integer, r As Integer)
        backX = textX - r
        backY = textY - r
        backW = textW + 2 * r
        backH = textH + 2 * r
        If hideNodes = False Then
            Dim x As Integer = posX + textW + horInterval
            Dim y As Integer = posY + diffH_
            For Each n In nodes
                n.posX = x
                n.posY = y
                n.textX = x
                Select Case n.style
                    Case 0
                        n.textY = n.posY
                    Case 2
                        n.textY = n.posY + n.GetHeight - n.textH
                    Case Else
                        If diffH_ = 0 Then
                            ' Centred case: a GetHeight of 50 and textH of 20 put the text 15
                            ' below the slot top.
                            n.textY = y + (n.GetHeight - n.textH) \ 2
                        Else '父节点高度大于子节点，采用上边线对齐法
                            n.textY = y
                        End If
                End Select
                y += verInterval + n.height
                n.UpdateNodePosition(horInterval, verInterval, r)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Children are drawn before this node's own text, and collapsed subtrees are skipped.
    ''' </summary>
    Public Sub DrawStr(ByRef g As Graphics)
        If hideNodes = False And nodes.Count Then
            For Each n In nodes
                n.DrawStr(g)
            Next
        End If
        g.DrawString(text, main.textFont, textColor, textX, textY)
    End Sub
    Public Sub DrawLinks(ByRef g As Graphics)
        If hideNodes = False And nodes.Count Then
            ' Each link runs from 2 pixels right of this text's vertical middle to the left edge
            ' of the child's text middle.
            Dim y = textY + textH \ 2
            Dim x As Integer = textX + textW + 2
            For Each n In nodes
                main.DrawLinks(g, x, y, n.textX, n.textY + n.textH \ 2, n)
                n.DrawLinks(g)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Children's backgrounds are drawn before this node's own background.
    ''' </summary>
    Public Sub DrawBack(ByRef g As Graphics)
        If hideNodes = False And nodes.Count Then
            For Each n In nodes
                n.DrawBack(g)
            Next
        End If
        main.DrawBack(g, Me)
    End Sub
    ''' <summary>
    ''' Hidden nodes return at once, so collapsed subtrees draw no switches because UpdateVisible
    ''' has marked them invisible.
    ''' </summary>
    Public Sub DrawSwitch(ByRef g As Graphics)
        If isVisible = False Or nodes.Count = 0 Then Return
        main.DrawSwitch(g, Me)
        For Each n In nodes
            n.DrawSwitch(g)
        Next
    End Sub
    ''' <summary>
    ''' A click inside the main.sWidth square at nodesX, nodesY toggles collapsing, refreshes
    ''' visibility and records the node in main.sNode. True ends the search in the calling nodes.
    ''' </summary>
    Public Function CheckSwitch(x As Integer, y As Integer) As Boolean
        If isVisible = False Or nodes.Count = 0 Then Return False
        If x < nodesX Or y < posY Then Return False
        If y > posY + height Then Return False
        If x < nodesX + main.sWidth Then
            If y > nodesY And y < nodesY + main.sWidth Then
                hideNodes = Not hideNodes
                Call UpdateVisible()
                main.sNode = Me
                Return True
            End If
        Else
            If hideNodes = True Then Return False
            For Each n In nodes
                If n.CheckSwitch(x, y) Then Return True
            Next
        End If
        Return False
    End Function
    ''' <summary>
    ''' Children are visible only when this node is visible and expanded. Expanding therefore keeps
    ''' grandchildren under a collapsed child hidden, while collapsing hides the whole subtree.
    ''' </summary>
    Public Sub UpdateVisible()
        If isVisible And hideNodes = False Then
            For Each n In nodes
                n.isVisible = True
                n.UpdateVisible()
            Next
        Else
            For Each n In nodes
                n.isVisible = False
                n.UpdateVisible()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the shown text of some children and output-linked nodes from their otherStr
    ''' entries. A DoubleLayer node needs at least two otherStr entries and two input nodes; an
    ''' OutputLayer child's text joins its first entry with this node's first entry.
    ''' </summary>
    Public Sub UpdateNotice()
        For Each n In nodes
            If n.type = MapNodeType_E.DoubleLayer_E Then
                n.text = n.otherStr(0) + ": " + n.otherStr(1) + ", " + n.inputNode(0).otherStr(0) + ", " + n.inputNode(1).otherStr(0)
            ElseIf n.type = MapNodeType_E.OutputLayer_E Then
                n.text = n.otherStr(0) + otherStr(0)
            End If
        Next
        For Each n In outputNode
            If n.type = MapNodeType_E.DoubleLayer_E Then
                n.text = n.otherStr(0) + ": " + n.otherStr(1) + ", " + n.inputNode(0).otherStr(0) + ", " + n.inputNode(1).otherStr(0)
            End If
        Next
    End Sub
End Class
