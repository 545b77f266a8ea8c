' A labelling form: the user opens a source image and an optional destination image, moves a red
' crosshair over both with the mouse or arrow keys, and clicks to record the crosshair position
' and the source pixel's RGB under the label chosen in the toolbar number box. The shared fields
' mx_ and my_ hold the current bitmap coordinates; mouse moves and tree selection set them, and
' MoveXY, ColorLabel and the click handler read them. The tree has three levels: label roots,
' numbered samples, and two leaves, "Pos: x, y" and "RGB: r, g, b". Records are saved to and
' imported from comma-separated text.
Imports System.IO

Public Class FormImageLabel
    ''' <summary>
    ''' The unmarked source bitmap; every crosshair frame is copied from it, and every recorded
    ''' colour is read from it.
    ''' </summary>
    Dim srcBit_ As Bitmap = Nothing
    Dim dstBit_ As Bitmap = Nothing
    ''' <summary>
    ''' Tick count of the last redraw, used with the 64 ms gap in PictureBox_MouseMove to throttle
    ''' crosshair redraws.
    ''' </summary>
    Dim time_ As Long = Environment.TickCount
    ''' <summary>
    ''' Guards against re-entering a redraw while one is running.
    ''' </summary>
    Dim isRun_ As Boolean = False
    Dim mx_ As Integer
    Dim my_ As Integer
    Dim pen_ As Pen = New Pen(Brushes.Red, 1.6)
    Private Sub FormImageLabel_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim sw = My.Computer.Screen.WorkingArea.Width
        Dim sh = My.Computer.Screen.WorkingArea.Height
        ' Shrinks the form to fit the working area less 100 pixels, keeping the aspect ratio with
        ' integer division; e.g. a width of 2000 on a 1920-wide area becomes 1820, and a height of
        ' 1000 becomes 1820*1000\2000 = 910.
        If Width + 100 > sw Then
            sw -= 100
            Height = sw * Height \ Width
            Width = sw
        End If
        If Height + 100 > sh Then
            sh -= 100
            Width = sh * Width \ Height
            Height = sh
        End If
        Left = (My.Computer.Screen.WorkingArea.Width - Width) \ 2
        Top = (My.Computer.Screen.WorkingArea.Height - Height) \ 2
        Dim host = New ToolStripControlHost(NumericUpDown_Label)
        ToolStrip1.Items.Add(host)
    End Sub
    Private Sub OpenImage(ByRef src As Bitmap, ByRef obj As PictureBox)
        Dim ofd = New OpenFileDialog
        ofd.Filter = "图片文件|*.PNG;*.JPEG;*.TIF;*.JPG"
        If ofd.ShowDialog() <> DialogResult.OK Then Return
        Dim tmp_bit As Bitmap = Nothing
        Try
            tmp_bit = Bitmap.FromFile(ofd.FileName)
        Catch ex As Exception
            Return
        End Try
        ' The old bitmap and its displayed copy are always set together, so the picture box has an
        ' image whenever src is set.
        If src IsNot Nothing Then
            src.Dispose()
            obj.Image.Dispose()
            GC.Collect()
        End If
        src = tmp_bit
        ' The picture box gets a copy so crosshairs drawn by MoveXY never touch the stored bitmap.
        ' New Bitmap makes it 32-bit: Mono draws no 24-bit RGB image (a common PNG) on screen.
        obj.Image = New Bitmap(src)
    End Sub

    Private Sub ToolStripButton_Open_Click(sender As Object, e As EventArgs) Handles ToolStripButton_Open.Click
        OpenImage(srcBit_, PictureBox_Src)
    End Sub

    Private Sub ToolStripButton_OpenDst_Click(sender As Object, e As EventArgs) Handles ToolStripButton_OpenDst.Click
        OpenImage(dstBit_, PictureBox_dst)
    End Sub
    ''' <summary>
    ''' Each call draws on a fresh copy of the unmarked bitmap, so the previous crosshair
    ''' disappears; only coordinates past the right or bottom edge are rejected.
    ''' </summary>
    Private Sub MoveXY(ByRef bit As Bitmap, ByRef obj As PictureBox)
        If bit Is Nothing Then Return
        If mx_ >= bit.Width Or my_ >= bit.Height Then Return
        Dim tmp_bit As Bitmap = New Bitmap(bit)
        Dim g = Graphics.FromImage(tmp_bit)
        g.DrawLine(pen_, mx_, 0, mx_, tmp_bit.Height)
        g.DrawLine(pen_, 0, my_, tmp_bit.Width, my_)
        obj.Image.Dispose()
        obj.Image = tmp_bit
        GC.Collect()
    End Sub
    ''' <summary>
    ''' Keeps the roots sorted by ascending label number, which is held in ToolTipText because Text
    ''' becomes "label:count"; e.g. with roots 1 and 3, id 2 is inserted at index 1, and an id above
    ''' every root is appended.
    ''' </summary>
    Private Function FindRoot(id As Integer) As TreeNode
        For i = 0 To TreeView_data.Nodes.Count - 1
            Dim tmp = CInt(TreeView_data.Nodes(i).ToolTipText)
            If tmp = id Then
                Return TreeView_data.Nodes(i)
            ElseIf tmp > id Then
                Dim new_ = New TreeNode
                new_.Text = id.ToString()
                new_.ToolTipText = id.ToString()
                TreeView_data.Nodes.Insert(i, new_)
                Return new_
            End If
        Next
        Dim t = id.ToString()
        Dim node = TreeView_data.Nodes.Add(t)
        node.ToolTipText = t
        Return node
    End Function
    Private Sub PictureBox_Click(sender As Object, e As EventArgs) Handles PictureBox_Src.Click, PictureBox_dst.Click
        ' A sample is recorded only when 1 <= x <= width-2 and 1 <= y <= height-2, the same bounds
        ' ColorLabel uses; clicks on either picture take the colour from srcBit_.
        If srcBit_ Is Nothing Or mx_ < 1 Or my_ < 1 Then Return
        If mx_ + 2 > srcBit_.Width Or my_ + 2 > srcBit_.Height Then Return
        Dim son = FindRoot(Convert.ToInt32(NumericUpDown_Label.Value))
        Dim col = srcBit_.GetPixel(mx_, my_)
        ' Samples are numbered 1, 2, 3 in order; the delete handler relies on this numbering.
        Dim node = son.Nodes.Add((son.Nodes.Count + 1).ToString())
        node.Nodes.Add("Pos: " + mx_.ToString() + ", " + my_.ToString())
        node.Nodes.Add("RGB: " + col.R.ToString() + ", " + col.G.ToString() + ", " + col.B.ToString())
        son.Text = son.ToolTipText + ":" + son.Nodes.Count.ToString()
    End Sub

    Private Sub FormImageLabel_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Arrow keys nudge the screen cursor by one pixel, but only when the cursor lies right of
        ' the tree panel, in screen coordinates.
        If Cursor.Position.X <= (Left + SplitContainer1.Panel1.Width + 10) Then Return
        Dim ox_ = Cursor.Position.X
        Dim oy_ = Cursor.Position.Y
        Select Case e.KeyValue
            Case Keys.Left
                Cursor.Position = New Point(ox_ - 1, oy_)
            Case Keys.Right
                Cursor.Position = New Point(ox_ + 1, oy_)
            Case Keys.Up
                Cursor.Position = New Point(ox_, oy_ - 1)
            Case Keys.Down
                Cursor.Position = New Point(ox_, oy_ + 1)
        End Select
    End Sub

    Private Sub TreeView_data_KeyDown(sender As Object, e As KeyEventArgs) Handles TreeView_data.KeyDown
        ' While the cursor is over the images, arrow keys are marked handled so they do not also
        ' move the tree selection.
        e.Handled = (Cursor.Position.X > (Left + SplitContainer1.Panel1.Width + 10))
    End Sub

    Private Sub TreeView_data_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeView_data.AfterSelect
        ' Only sample nodes (level 1) move the crosshair; isRun_ stops this from overlapping a
        ' mouse redraw.
        If TreeView_data.SelectedNode Is Nothing Or isRun_ Then Return
        If TreeView_data.SelectedNode.Level <> 1 Then Return
        isRun_ = True
        Dim str = TreeView_data.SelectedNode.Nodes(0).Text
        ' Mid from the 5th character drops "Pos:", so "Pos: 12, 34" becomes " 12, 34", and CInt
        ' accepts the spaces around " 12" and " 34".
        str = Mid(str, 5, str.Length - 4)
        Dim ss = str.Split(New Char() {Convert.ToChar(",")})
        mx_ = CInt(ss(0))
        my_ = CInt(ss(1))
        MoveXY(srcBit_, PictureBox_Src)
        MoveXY(dstBit_, PictureBox_dst)
        ColorLabel()
        ' Resetting time_ keeps a mouse move within the next 64 ms from overwriting the selected
        ' position.
        time_ = Environment.TickCount
        isRun_ = False
    End Sub

    Private Sub 删除ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 删除ToolStripMenuItem.Click
        Dim node As TreeNode = TreeView_data.SelectedNode
        If node Is Nothing Then Return
        ' Leaf nodes cannot be deleted. Deleting a root drops all its samples, and deleting a
        ' root's last sample drops the root too. Otherwise the later samples are renumbered; e.g.
        ' deleting sample 2 of 4 gives index 1, and the former samples 3 and 4 become 2 and 3.
        If node.Level > 1 Then Return
        If node.Level = 0 Then
            node.Remove()
        ElseIf node.Parent.Nodes.Count = 1 Then
            node.Parent.Remove()
        Else
            Dim pare = node.Parent
            Dim index = CInt(node.Text) - 1
            node.Remove()
            While index < pare.Nodes.Count
                pare.Nodes(index).Text = (index + 1).ToString()
                index += 1
            End While
            pare.Text = pare.ToolTipText + ":" + pare.Nodes.Count.ToString()
        End If
        GC.Collect()
    End Sub

    Private Sub ToolStripButton_Save_Click(sender As Object, e As EventArgs) Handles ToolStripButton_Save.Click
        If TreeView_data.Nodes.Count = 0 Then
            MessageBox.Show("当前没有数据可以保存")
            Return
        End If
        Dim sfd As SaveFileDialog = New SaveFileDialog
        sfd.Filter = "*.txt|*.txt"
        sfd.FileName = GetTimeString()
        If sfd.ShowDialog() <> DialogResult.OK Then Return
        ' FileMode.Create overwrites any existing file. The header has no line break, and each
        ' record starts with CRLF, so the file ends without one.
        Dim fw As FileStream = New FileStream(sfd.FileName, FileMode.Create)
        Dim ch As String = "Label, x, y, R, G, B"
        Dim bs As Byte() = System.Text.Encoding.UTF8.GetBytes(ch)
        fw.Write(bs, 0, bs.Length)
        For Each node As TreeNode In TreeView_data.Nodes
            If node.Level <> 0 Then Continue For
            WriteData(node, fw)
        Next
        fw.Close()
        MessageBox.Show("保存完毕")
    End Sub
    ''' <summary>
    ''' Writes one line per sample: the label, then each leaf's text from its 5th character. For
    ''' example, label 3 gives "3, 12, 34, 255, 0, 0", which ImportData reads back because
    ''' Integer.TryParse accepts the spaces around each field.
    ''' </summary>
    Private Sub WriteData(father As TreeNode, ByRef fw As FileStream)
        Dim str As String
        Dim buffer() As Byte = {0}
        For Each son As TreeNode In father.Nodes
            str = vbCrLf + father.ToolTipText
            For Each sonson As TreeNode In son.Nodes
                str += "," + Mid(sonson.Text, 5, sonson.Text.Length - 4)
            Next
            buffer = System.Text.Encoding.UTF8.GetBytes(str)
            fw.Write(buffer, 0, buffer.Length)
        Next
    End Sub
    Private Sub PictureBox_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox_Src.MouseMove, PictureBox_dst.MouseMove
        ' mx_ and my_ are the mouse position less 10 and can be negative; MoveXY does not check
        ' for that, but the click handler and ColorLabel reject it.
        If isRun_ Or time_ + 64 > Environment.TickCount Then Return

        isRun_ = True
        mx_ = e.X - 10
        my_ = e.Y - 10
        MoveXY(srcBit_, PictureBox_Src)
        MoveXY(dstBit_, PictureBox_dst)
        ColorLabel()
        time_ = Environment.TickCount
        isRun_ = False
    End Sub
    ''' <summary>
    ''' A line is kept only if it has exactly six non-negative integers, a label of at most 100 and
    ''' colour values of at most 255; the header line fails parsing and is skipped. Valid lines are
    ''' grouped by label before being added to the tree.
    ''' </summary>
    Private Sub ImportData(ByRef f As String)
        Dim fs = New FileStream(f, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
        Dim sr = New StreamReader(fs)
        Dim categorizing_ = New Dictionary(Of Integer, List(Of TreeNode))
        Dim temp_str(0 To 0) As String
        Dim temp_num(0 To 5) As Integer
        While sr.EndOfStream = False
            temp_str = sr.ReadLine().Split(New Char() {Convert.ToChar(",")})
            If temp_str.Length <> 6 Then Continue While
            Dim legitimate_data_ = True
            For i = 0 To 5
                If Integer.TryParse(temp_str(i), temp_num(i)) = False Then
                    legitimate_data_ = False
                    Exit For
                End If
                If temp_num(i) < 0 Then
                    legitimate_data_ = False
                    Exit For
                End If
            Next
            If legitimate_data_ = False Then Continue While
            If temp_num(0) > 100 Then Continue While
            For i = 3 To 5
                If temp_num(i) > 255 Then Continue While
            Next
            Dim tmp As List(Of TreeNode)
            If categorizing_.ContainsKey(temp_num(0)) = False Then
                tmp = New List(Of TreeNode)
                categorizing_.Add(temp_num(0), tmp)
            Else
                tmp = categorizing_.Item(temp_num(0))
            End If
            Dim son_ As TreeNode = New TreeNode
            son_.Nodes.Add("Pos: " & temp_num(1).ToString() & ", " & temp_num(2).ToString())
            son_.Nodes.Add("RGB: " & temp_num(3).ToString() & ", " & temp_num(4).ToString() & ", " & temp_num(5).ToString())
            tmp.Add(son_)
        End While
        sr.Close()
        fs.Close()
        Dim data_ArrayList_ = New List(Of KeyValuePair(Of Integer, List(Of TreeNode)))
        For Each item As KeyValuePair(Of Integer, List(Of TreeNode)) In categorizing_
            data_ArrayList_.Add(New KeyValuePair(Of Integer, List(Of TreeNode))(item.Key, item.Value))
        Next
        For i = 0 To data_ArrayList_.Count - 1
            ' Imported samples are added after any existing ones under the same root; e.g. a root
            ' with 2 samples that gains 3 numbers them 3 to 5 and becomes "3:5".
            Dim node_ = FindRoot(data_ArrayList_.Item(i).Key)
            Dim x = node_.Nodes.Count
            For xi = 0 To data_ArrayList_.Item(i).Value.Count - 1
                x += 1
                data_ArrayList_.Item(i).Value.Item(xi).Text = x.ToString()
            Next
            node_.Nodes.AddRange(data_ArrayList_.Item(i).Value.ToArray())
            node_.Text = node_.ToolTipText + ":" + node_.Nodes.Count.ToString()
        Next
    End Sub

    Private Sub ToolStripButton_Import_Click(sender As Object, e As EventArgs) Handles ToolStripButton_Import.Click
        Dim ofd As OpenFileDialog = New OpenFileDialog
        ofd.Filter = "*.txt|*.txt"
        If ofd.ShowDialog() <> DialogResult.OK Then Return
        ImportData(ofd.FileName)
    End Sub
    ''' <summary>
    ''' Shows the source pixel under the crosshair in the colour swatch, within the same bounds the
    ''' click handler uses.
    ''' </summary>
    Private Sub ColorLabel()
        If mx_ < 1 Or my_ < 1 Then Return
        If srcBit_ Is Nothing Then Return
        If mx_ + 2 > srcBit_.Width Then Return
        If my_ + 2 > srcBit_.Height Then Return
        PictureBox_Color.BackColor = srcBit_.GetPixel(mx_, my_)
    End Sub
End Class
