' Hosts a mind-map editor in its own window: a scrollable panel holds a picture box showing the
' drawn map, plus a hidden text box that is laid over a node while its text is edited. A shared
' context menu acts on the node under the pointer, which the menu's opening handler stores in
' node_; every node command then uses node_, so that handler must run first. Each change to the
' map ends in UpdateDraw, which replaces the picture. Dragging with the mouse moves the picture
' and the text box together. Maps are saved and loaded as .mind files, and can be exported as
' Markdown or PNG.
Imports System.IO
Imports TalteVio

Friend Class ClassMindMapApp

''' <summary>
''' Edit box for node text. It sits on the panel above the picture box, so its position is the
''' node's offset plus pBox_'s offset.
''' </summary>
Dim rText_ As New RichTextBox
Dim pBox_ As New PictureBox
Dim form_ As New Form
Dim cmStrip_ As New ContextMenuStrip
Dim panel_ As New Panel
Dim tsAddNode_, tsDeleteNode_, tsClearNode_, ftColor_, ftStyle_, ftBack_, bColor_, bHide_, bHideBack_, bShow_ As ToolStripItem
Dim bShowBack_, tsBack_, tsSave_, tsOpen_ As ToolStripItem
Dim tsBoder_, tsLink_ As ToolStripMenuItem
Dim tsStyle_ As ToolStripMenuItem

Dim mind_ As New ClassMindMap
''' <summary>
''' Node chosen by the last menu opening, double-click or Add_Click; all node commands assume it is
''' set.
''' </summary>
Dim node_ As ClassMindMapNode

''' <summary>
''' Returns False, with no exception escaping, when the file cannot be opened, is under 5 bytes,
''' lacks the four-byte header or fails inside mind_.ReadData. On every path the stream is closed
''' before returning.
''' </summary>
Private Function ReadData(ByRef f As String) As Boolean

    'open file
    Dim f1 As FileStream
    Try
          f1 = New FileStream(f, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
    Catch ex As Exception
          Return False
    End Try

    If f1.Length < 5 Then
        f1.Close()
        Return False
    End If

    '验证fmind文件
    If f1.ReadByte <> 20 Or f1.ReadByte <> 20 Or f1.ReadByte <> 12 Or f1.ReadByte <> 19 Then
        f1.Close()
        Return False
    End If

    ' Type byte after the header. Any nonzero value resets every node's type after loading.
    Dim nType As Byte = f1.ReadByte

    Try
        mind_.ReadData(f1)
    Catch ex As Exception
        f1.Close()
        Return False
    End Try

    '设置节点类型
    If nType Then
        mind_.SetAllNodeType(MapNodeType_E.Nothing_E)
    End If

    f1.Close()
    Return True
End Function

''' <summary>
''' FileMode.Create overwrites an existing file. The header matches the one ReadData checks.
''' </summary>
Private Sub WriteData(ByRef f As String)
    Dim f1 As New FileStream(f, FileMode.Create)

    f1.WriteByte(20)
    f1.WriteByte(20)
    f1.WriteByte(12)
    f1.WriteByte(19)

    '存nType，普通为0，主题典型为1
    f1.WriteByte(0)
    ' Always writes 0, so files saved here never trigger the node-type reset on load.
    mind_.WriteData(f1)

    f1.Close()
End Sub

''' <summary>
''' x_ and y_ hold the last pointer position in picture-box coordinates. They are updated only by
''' moves over the picture, and they drive node lookup for the menu and for double-clicks.
''' </summary>
Dim x_, y_ As Integer
Dim g_ As Graphics
''' <summary>
''' 1x1 bitmap whose Graphics g_ is used only to measure text.
''' </summary>
Dim gbit_ As New Bitmap(1, 1)
''' <summary>
''' Padding added around measured text when sizing the edit box, not the font size itself.
''' </summary>
Dim fontSize_ As SizeF

Public Sub Show(ByRef ft As Font, ByRef ic As Icon)
    panel_.Dock = DockStyle.Fill
    panel_.Controls.Add(pBox_)
    panel_.AutoScroll = True
    pBox_.SizeMode = PictureBoxSizeMode.AutoSize
    form_.Controls.Add(panel_)
    form_.StartPosition = FormStartPosition.CenterScreen
    ' The window is the screen working area minus 100, capped at 1000 by 750.
    form_.Width = Math.Min(My.Computer.Screen.WorkingArea.Width - 100, 1000)
    form_.Height = Math.Min(My.Computer.Screen.WorkingArea.Height - 100, 750)

    panel_.Controls.Add(rText_)
    rText_.BorderStyle = BorderStyle.None
    rText_.Visible = False
    rText_.BackColor = System.Drawing.Color.FromArgb(210, 196, 202)


    pBox_.ContextMenuStrip = cmStrip_
    panel_.ContextMenuStrip = cmStrip_

    cmStrip_.Font = ft
    tsAddNode_ = cmStrip_.Items.Add("添加节点")
    tsDeleteNode_ = cmStrip_.Items.Add("删除节点")
    tsClearNode_ = cmStrip_.Items.Add("清空节点")
    cmStrip_.Items.Add("-")

    Dim tsFont As ToolStripMenuItem = cmStrip_.Items.Add("字体")
    ftColor_ = tsFont.DropDownItems.Add("颜色")
    ftStyle_ = tsFont.DropDownItems.Add("形态")
    ftBack_ = tsFont.DropDownItems.Add("背景")

    tsBoder_ = cmStrip_.Items.Add("边框")
    bColor_ = tsBoder_.DropDownItems.Add("颜色")
    bHide_ = tsBoder_.DropDownItems.Add("隐藏边框")
    bShow_ = tsBoder_.DropDownItems.Add("显示边框")
    bHideBack_ = tsBoder_.DropDownItems.Add("隐藏背景")
    bShowBack_ = tsBoder_.DropDownItems.Add("显示背景")

    tsLink_ = cmStrip_.Items.Add("连线")
    AddHandler tsLink_.DropDownItems.Add("颜色").Click, AddressOf LColor_Click
    AddHandler tsLink_.DropDownItems.Add("宽度").Click, AddressOf LWidth_Click

    tsStyle_ = cmStrip_.Items.Add("风格")

    Dim bTopD As ToolStripMenuItem = tsStyle_.DropDownItems.Add("居上")
    ' The tooltip text carries the numeric style code that Style_Click parses.
    bTopD.ToolTipText = "0"
    AddHandler bTopD.Click, AddressOf Style_Click
    Dim bCenterBD As ToolStripMenuItem = tsStyle_.DropDownItems.Add("居中")
    bCenterBD.ToolTipText = "1"
    AddHandler bCenterBD.Click, AddressOf Style_Click
    Dim bBottomD As ToolStripMenuItem = tsStyle_.DropDownItems.Add("居下")
    bBottomD.ToolTipText = "2"
    AddHandler bBottomD.Click, AddressOf Style_Click
    cmStrip_.Items.Add("-")
    tsBack_ = cmStrip_.Items.Add("背景")

    tsSave_ = cmStrip_.Items.Add("保存")
    tsOpen_ = cmStrip_.Items.Add("导入")

    AddHandler tsAddNode_.Click, AddressOf Add_Click
    AddHandler tsDeleteNode_.Click, AddressOf Delete_Click
    AddHandler tsClearNode_.Click, AddressOf Clear_Click
    AddHandler cmStrip_.Opening, AddressOf CM_Opening

    AddHandler ftColor_.Click, AddressOf FTColor_Click
    AddHandler ftStyle_.Click, AddressOf FTStyle_Click
    AddHandler ftBack_.Click, AddressOf FTBack_Click

    AddHandler bColor_.Click, AddressOf BColor_Click

    AddHandler bHide_.Click, AddressOf BHide_Click
    AddHandler bHideBack_.Click, AddressOf BHideBack_Click

    AddHandler bShow_.Click, AddressOf BShow_Click
    AddHandler bShowBack_.Click, AddressOf BShowBack_Click

    AddHandler tsSave_.Click, AddressOf Save_Click
    AddHandler tsOpen_.Click, AddressOf Open_Click

    AddHandler pBox_.MouseMove, AddressOf Img_Move
    AddHandler pBox_.DoubleClick, AddressOf Img_DoubleClick
    AddHandler pBox_.MouseDown, AddressOf Mouse_Down
    AddHandler pBox_.MouseUp, AddressOf Mouse_Up
    AddHandler pBox_.Click, AddressOf Img_Click

    AddHandler panel_.MouseMove, AddressOf Mouse_Move
    AddHandler panel_.MouseDown, AddressOf Mouse_Down
    AddHandler panel_.MouseUp, AddressOf Mouse_Up

    AddHandler rText_.TextChanged, AddressOf Text_TextChanged
    AddHandler rText_.KeyDown, AddressOf Text_KeyDown

    AddHandler tsBack_.Click, AddressOf Back_Click

    FormLoad(ft, ic)
    ' -1 marks "no drag in progress" for Mouse_Move.
    mouseX_ = -1
End Sub

''' <summary>
''' Derives padding from the width w of "H" in the map font. The height is (w*5)\18+4, clamped to
''' 8..36, and the width is w\2+6, at least 8. For w = 18, the height is 90\18+4 = 9 and the width
''' is 9+6 = 15.
''' </summary>
Private Sub UpdateFontSize()
    fontSize_.Width = g_.MeasureString("H", mind_.textFont).Width
    fontSize_.Height = CLng(fontSize_.Width * 5) \ 18 + 4
    fontSize_.Width = CLng(fontSize_.Width) \ 2 + 6

    If fontSize_.Height > 36 Then
        fontSize_.Height = 36
    ElseIf fontSize_.Height < 8 Then
        fontSize_.Height = 8
    End If

    If fontSize_.Width < 8 Then
        fontSize_.Width = 8
    End If
End Sub

Private Sub FormLoad(ByRef ft As Font, ByRef ic As Icon)
    ' The map starts with a 12-point font of the caller's family and style.
    Dim f As New Font(ft.FontFamily, 12.0!, ft.Style)

    form_.Text = "Mind Map"
    form_.Icon = ic

    mind_.root = mind_.CreateNode
    mind_.root.text = "主题"
    mind_.SetFont(f)

    '设置初始化
    g_ = Graphics.FromImage(gbit_)
    SetHQForGraph(g_)
    UpdateFontSize()

    ' Gives UpdateDraw an image to dispose on its first call.
    pBox_.Image = New Bitmap(1, 1)
    rText_.Font = f
    panel_.BackColor = mind_.backColor

    ' The form is shown before the first draw and centering, so the docked panel already has its
    ' real size when Reset_Click reads it.
    form_.Show()

    mind_.UpdateSwicth()
    UpdateDraw()
    Reset_Click()
End Sub


''' <summary>
''' isDraw_ makes Mouse_Move skip while the picture is swapped. The old image is disposed before the
''' new one replaces it.
''' </summary>
Private Sub UpdateDraw()
    isDraw_ = True

    '释放资源
    pBox_.Image.Dispose()

    pBox_.Image = mind_.Draw(True)

    GC.Collect()
    isDraw_ = False
End Sub

Private Sub NodeEdit()
    rText_.BackColor = node_.backColor.Color
    rText_.Left = node_.backX + pBox_.Left
    rText_.Top = node_.backY + pBox_.Top
    rText_.Text = node_.text
    ' Called directly so the box is sized for the current text before it appears.
    Text_TextChanged(rText_, Nothing)
    rText_.SelectionStart = rText_.TextLength
    ' Keeps the edit box above the picture on the panel.
    pBox_.SendToBack()
    rText_.Visible = True
    rText_.Focus()
End Sub

''' <summary>
''' The new child goes right of node_ by horInterval when node_ has no children. Otherwise it takes
''' the first child's x and sits verInterval below the last child's bottom (posY + height). It
''' becomes node_ and opens for editing at once.
''' </summary>
Private Sub Add_Click()
    Dim node = mind_.CreateNode()
    Dim h = node_.textH
    If node_.nodes.Count = 0 Then
        node.textX = node_.textX + node_.width + mind_.horInterval
        node.textY = node_.textY
    Else
        node.textX = node_.nodes(0).textX
        node.textY = node_.nodes(node_.nodes.Count - 1).height + node_.nodes(node_.nodes.Count - 1).posY + mind_.verInterval
    End If

    node_.AddNode(node)
    ' Unhides the children, so the new node is visible even if the branch was collapsed.
    node_.hideNodes = False
    node_.UpdateVisible()
    UpdateDraw()
    node_ = node
    NodeEdit()
End Sub

Private Sub Clear_Click()
    node_.nodes.Clear()
    UpdateDraw()
End Sub

Private Sub Delete_Click()
    node_.Delete()
    UpdateDraw()
End Sub

''' <summary>
''' A click on empty space hides the node items but leaves the map-wide font style, link,
''' background, save and open items. A node with id 0 cannot be deleted, and only the border and
''' background toggles matching the node's state are shown.
''' </summary>
Private Sub CM_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs)
    node_ = mind_.FindNodeByPosition(x_, y_)

    If node_ Is Nothing Then
        tsClearNode_.Visible = False
        tsDeleteNode_.Visible = False
        tsAddNode_.Visible = False
        ftBack_.Visible = False
        ftColor_.Visible = False
        tsStyle_.Visible = False
        tsBoder_.Visible = False
        Return
    End If

    If node_.nodes.Count = 0 Then
        tsClearNode_.Visible = False
    Else
        tsClearNode_.Visible = True
    End If

    If node_.id = 0 Then
        tsDeleteNode_.Visible = False
    Else
        tsDeleteNode_.Visible = True
    End If

    tsAddNode_.Visible = True
    ftBack_.Visible = True
    ftColor_.Visible = True
    tsStyle_.Visible = True
    tsBoder_.Visible = True

    bHide_.Visible = node_.isShowBorder
    bShow_.Visible = Not node_.isShowBorder

    bHideBack_.Visible = node_.isFillBack
    bShowBack_.Visible = Not node_.isFillBack
End Sub

Private Sub FTColor_Click()
    Dim co As New ColorDialog
    co.Color = node_.textColor.Color
    If co.ShowDialog = DialogResult.OK Then
        node_.textColor.Color = co.Color
        UpdateDraw()
    End If
End Sub

Private Sub FTStyle_Click()
    Dim f As New FontDialog
    f.Font = mind_.textFont
    If f.ShowDialog = DialogResult.OK Then
        ' Errors from applying the font are ignored. The edit box font, padding, drawing and
        ' centering are updated anyway.
        Try
            mind_.SetFont(f.Font)
        Catch ex As Exception
        End Try

        rText_.Font = f.Font
        UpdateFontSize()
        UpdateDraw()
        Reset_Click()
    End If
End Sub

Private Sub FTBack_Click()
    Dim co As New ColorDialog
    co.Color = node_.backColor.Color
    If co.ShowDialog = DialogResult.OK Then
        node_.backColor.Color = co.Color
        UpdateDraw()
    End If
End Sub

Private Sub BColor_Click()
    Dim co As New ColorDialog
    co.Color = node_.borderPen.Color
    If co.ShowDialog = DialogResult.OK Then
        node_.borderPen.Color = co.Color
        UpdateDraw()
    End If
End Sub

Private Sub BHide_Click()
    node_.isShowBorder = False
    UpdateDraw()
End Sub

Private Sub BHideBack_Click()
    node_.isFillBack = False
    UpdateDraw()
End Sub

Private Sub BShow_Click()
    node_.isShowBorder = True
    UpdateDraw()
End Sub

Private Sub BShowBack_Click()
    node_.isFillBack = True
    UpdateDraw()
End Sub

Private Sub Img_Move(sender As Object, e As MouseEventArgs)
    x_ = e.X
    y_ = e.Y

    Mouse_Move()
End Sub

Private Sub Img_DoubleClick()
    node_ = mind_.FindNodeByPosition(x_, y_)

    If Not node_ Is Nothing Then
        NodeEdit()
    End If
End Sub

''' <summary>
''' When a switch on the map is toggled, the toggled node's text position is read before and after
''' the redraw. The picture is shifted by the difference so that node stays put on screen; if its x
''' goes from 300 to 250, pBox_ moves 50 right.
''' </summary>
Private Sub Img_Click(s As Object, e As MouseEventArgs)
    If e.Button = MouseButtons.Left Then
        If mind_.root.CheckSwitch(e.X, e.Y) Then
            '更新节点位置
            Dim x = mind_.sNode.textX
            Dim y = mind_.sNode.textY

            UpdateDraw()

            pBox_.Left = pBox_.Left + (x - mind_.sNode.textX)
            pBox_.Top = pBox_.Top + (y - mind_.sNode.textY)

            panel_.Refresh()
        End If
    End If
End Sub

Private Sub Save_Click()
    Dim sf As New SaveFileDialog
    sf.Filter = "*.mind|*.mind|*.md|*.md|窗口图1|*.png|窗口图2|*.1.png"
    sf.FileName = GetTimeString()

    If sf.ShowDialog = DialogResult.OK Then
        '保存全图
        If sf.FileName.ToLower.EndsWith(".1.png") Then
            ' Must be tested before the generic PNG branch. "map.1.png" loses its last five
            ' characters and gets "png", giving "map.png", saved from a fresh Draw(False).
            mind_.Draw(False).Save(Mid(sf.FileName, 1, sf.FileName.Length - 5) + "png", Imaging.ImageFormat.Png)
        ElseIf sf.FileName.ToLower.EndsWith(".mind") Then
            'save file
            WriteData(sf.FileName)
        ElseIf sf.FileName.ToLower.EndsWith(".md") Then
            mind_.WriteMarkDown(sf.FileName)
        Else
            ' Any other name, including .png, saves the picture currently shown.
            pBox_.Image.Save(sf.FileName, Imaging.ImageFormat.Png)
        End If
    End If
End Sub

''' <summary>
''' On success the switches, background, drawing and centering are refreshed from the loaded map. A
''' failed load reports an error instead.
''' </summary>
Private Sub Open_Click()
    Dim sf As New OpenFileDialog
    sf.Filter = "*.mind|*.mind"

    If sf.ShowDialog = DialogResult.OK Then
        If ReadData(sf.FileName) Then
            mind_.UpdateSwicth()
            panel_.BackColor = mind_.backColor
            UpdateDraw()
            Reset_Click()
        Else
            MessageBox.Show("数据文件有误")
        End If
    End If
End Sub

Private Sub Text_KeyDown(sender As Object, e As KeyEventArgs)
    If e.KeyData = Keys.Enter Then
        ' Enter commits only with the caret at the end of the text; anywhere else the key reaches
        ' the box as usual.
        If rText_.SelectionStart >= rText_.TextLength Then
            rText_.Visible = False
            node_.text = rText_.Text
            UpdateDraw()
        End If
    End If
End Sub

Private Sub Text_TextChanged(sender As Object, e As EventArgs)
    Dim t = "H"

    ' Empty text is measured as "H", so the box never collapses.
    If sender.Text.length <> 0 Then
        t = sender.Text
    End If

    Dim s As SizeF = g_.MeasureString(t, sender.Font)
    ' The box is never smaller than the node's background rectangle.
    rText_.Width = Math.Max(s.Width + fontSize_.Width, node_.backW)
    rText_.Height = Math.Max(s.Height + fontSize_.Height, node_.backH)
End Sub

Private Sub Back_Click()
    Dim co As New ColorDialog
    co.Color = mind_.backColor
    If co.ShowDialog = DialogResult.OK Then
        mind_.backColor = co.Color
        panel_.BackColor = co.Color
        mind_.UpdateSwicth()
        UpdateDraw()
    End If
End Sub

Private Sub Style_Click(ByVal obj As ToolStripMenuItem, ByVal e As System.EventArgs)
    Dim s = CInt(obj.ToolTipText)

    If s <> node_.style Then
        node_.style = s
        UpdateDraw()
    End If
End Sub

Private Sub LColor_Click()
    Dim co As New ColorDialog
    co.Color = mind_.penLink.Color
    If co.ShowDialog = DialogResult.OK Then
        mind_.penLink.Color = co.Color
        UpdateDraw()
    End If
End Sub

Private Sub LWidth_Click()
    Dim t As String = InputBoxStr("", "宽度", mind_.penLink.Width.ToString, cmStrip_.Font)
    Dim w As Integer = StrToInteger(t, mind_.penLink.Width)

    ' Accepts only widths 1 to 65 that differ from the current one; anything else leaves the link
    ' unchanged.
    If w > 0 And w < 66 And w <> mind_.penLink.Width Then
        mind_.penLink.Width = w
        UpdateDraw()
    End If
End Sub

Dim mouseX_, mouseY_ As Integer

''' <summary>
''' Records screen coordinates and the starting positions of both controls. Moves are computed from
''' these, since the picture itself moves under the pointer.
''' </summary>
Private Sub Mouse_Down()
    mouseX_ = Cursor.Position.X
    mouseY_ = Cursor.Position.Y

    px_ = pBox_.Left
    py_ = pBox_.Top

    px2_ = rText_.Left
    py2_ = rText_.Top

    tTime_ = Environment.TickCount
End Sub

Private Sub Mouse_Up()
    mouseX_ = -1
End Sub

''' <summary>
''' px_/py_ and px2_/py2_ are the positions of the picture and the edit box at press time; tTime_ is
''' the last press or applied move.
''' </summary>
Dim px_, py_, px2_, py2_ As Integer
Dim tTime_ As Long

'防止刷新太快，导致无法移动，加入时间判断
Private Sub Mouse_Move()
    If (mouseX_ = -1 Or isDraw_) Then
        Return
    End If

    ' Moves come at most once per 64 ms after the press or the last applied move.
    If tTime_ + 64 > Environment.TickCount Then
        Return
    End If

    isDraw_ = True
    ' Offsets are measured from the press point, not from the previous move, so skipped moves lose
    ' nothing.
    pBox_.Left = px_ + Cursor.Position.X - mouseX_
    pBox_.Top = py_ + Cursor.Position.Y - mouseY_

    rText_.Left = px2_ + Cursor.Position.X - mouseX_
    rText_.Top = py2_ + Cursor.Position.Y - mouseY_

    panel_.Refresh()
    isDraw_ = False

    tTime_ = Environment.TickCount
End Sub

Private Sub Reset_Click()
    mouseX_ = -1

    ' Centers the picture in the panel, or pins it at 1 when it is larger. A 500-wide picture in
    ' an 800-wide panel gets Left 150; a 1000-wide one gets 1.
    Dim x = Math.Max(1, (panel_.Width - pBox_.Width) \ 2)
    Dim y = Math.Max(1, (panel_.Height - pBox_.Height) \ 2)

    pBox_.Left = x
    pBox_.Top = y
    panel_.Refresh()
End Sub

''' <summary>
''' True while the picture is replaced or moved; Mouse_Move returns at once while it is set.
''' </summary>
Private isDraw_ As Boolean = False
End Class
