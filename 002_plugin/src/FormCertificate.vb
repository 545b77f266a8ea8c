''' <summary>
''' Crops a region with a fixed width-to-height ratio out of a loaded picture and saves it as PNG or
''' JPEG. The ratio comes from a preset millimetre size or a custom size. The source is scaled by
''' the zoom factor into zoomBit_, and every overlay is drawn on bit_, a fresh copy of zoomBit_ that
''' the picture box shows. Selection is a small state machine: topX_ = -1 means no anchor yet, and
''' width_ = -1 means an anchor but no fixed rectangle. A first click sets the anchor, moving sizes
''' the rectangle, a second click fixes it, a double-click clears it and arrow keys nudge it. time_
''' is shared by the handlers to keep redraws at least 64 ms apart and to block redraws re-entered
''' through Application.DoEvents.
''' </summary>
Public Class FormCertificate
    ''' <summary>
    ''' Kept in step with the items of ToolStripComboBox_Size, so the entry at SelectedIndex is the
    ''' size shown; the last entry is the custom size, rewritten by the two text boxes.
    ''' </summary>
    Private vecSize As New List(Of KeyValuePair(Of Integer, Integer))
    ''' <summary>
    ''' Scale from source pixels to displayed pixels; all selection coordinates are in this
    ''' displayed space.
    ''' </summary>
    Private zoom_ As Double = 1.0
    Private rWidth_ As Long = 0 ' 0 表示没有设置
    Private rHeight_ As Long = 0
    Private topX_ As Integer = 0 ' 左上角
    Private topY_ As Integer = 0
    ''' <summary>
    ''' Stays -1 while the rectangle still follows the mouse; the second click sets it from height_
    ''' and the ratio.
    ''' </summary>
    Private width_ As Integer = 0
    Private height_ As Integer = 0
    Public srcImg As Bitmap = Nothing
    ''' <summary>
    ''' Scaled copy of srcImg with no marks; each redraw copies it into bit_ so earlier lines do not
    ''' remain.
    ''' </summary>
    Private zoomBit_ As Bitmap = Nothing
    Private bit_ As Bitmap = Nothing
    Private pen_ As Pen = New Pen(Brushes.Red, 1.6)
    ''' <summary>
    ''' Last pointer position shifted 8 px left and up; clicks use it rather than their own event
    ''' position.
    ''' </summary>
    Private mouseX_ As Integer = 0
    Private mouseY_ As Integer = 0
    ' Starts expired, so that the picture shows as soon as the window loads.
    Private time_ As Integer = Environment.TickCount - 64
    Private Sub FormCertificate_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' 按毫米设置的图片大小
        vecSize.Add(New KeyValuePair(Of Integer, Integer)(33, 22))
        vecSize.Add(New KeyValuePair(Of Integer, Integer)(25, 35))
        vecSize.Add(New KeyValuePair(Of Integer, Integer)(22, 32))
        vecSize.Add(New KeyValuePair(Of Integer, Integer)(33, 48))
        vecSize.Add(New KeyValuePair(Of Integer, Integer)(48, 33))
        vecSize.Add(New KeyValuePair(Of Integer, Integer)(35, 53))
        vecSize.Add(New KeyValuePair(Of Integer, Integer)(127, 89))
        vecSize.Add(New KeyValuePair(Of Integer, Integer)(152, 102))
        vecSize.Add(New KeyValuePair(Of Integer, Integer)(178, 127))
        vecSize.Add(New KeyValuePair(Of Integer, Integer)(203, 152))
        vecSize.Add(New KeyValuePair(Of Integer, Integer)(254, 203))
        vecSize.Add(New KeyValuePair(Of Integer, Integer)(305, 203))
        vecSize.Add(New KeyValuePair(Of Integer, Integer)(381, 254))
        vecSize.Add(New KeyValuePair(Of Integer, Integer)(0, 0)) ' 自定义

        ' Setting SelectedIndex raises the SelectedIndexChanged handlers, which fill zoom_,
        ' rWidth_ and rHeight_; zoom starts at the last list item and size at the 25 by 35 entry.
        Me.ToolStripComboBox_Zoom.SelectedIndex = Me.ToolStripComboBox_Zoom.Items.Count - 1
        Me.ToolStripComboBox_Size.SelectedIndex = 1
        If Me.srcImg IsNot Nothing Then
            UpdateImage()
        End If
    End Sub

    Private Sub ToolStripButton_Open_Click(sender As Object, e As EventArgs) Handles ToolStripButton_Open.Click
        Dim openFileDialog As OpenFileDialog = New OpenFileDialog()
        openFileDialog.Filter = "*.png;*.jpg;*.jpeg|*.png;*.jpg;*.jpeg"
        If (openFileDialog.ShowDialog() = DialogResult.OK) Then
            ' The old source is disposed before loading, so a file that fails to load leaves
            ' srcImg as Nothing; UpdateImage then does nothing and Save refuses, though the old
            ' zoomed picture stays on screen.
            If Me.srcImg IsNot Nothing Then
                Me.srcImg.Dispose()
                Me.srcImg = Nothing
            End If
            Try
                Me.srcImg = Image.FromFile(openFileDialog.FileName)
            Catch ex As Exception
                MessageBox.Show("打开文件出错", "出错")
                Return
            End Try
            UpdateImage()
        End If
    End Sub
    Private Sub UpdateImage()
        ' 限制重新绘制图片
        If time_ + 64 > Environment.TickCount Or Me.srcImg Is Nothing Then
            Return
        End If
        ' Pushing time_ 20 s ahead makes any UpdateImage or MouseMove reached through DoEvents
        ' return at once, so the bitmaps are not replaced mid-call; the last line restores it.
        time_ = Environment.TickCount + 20000
        Application.DoEvents()
        If Me.zoomBit_ IsNot Nothing Then
            Me.zoomBit_.Dispose()
            Me.zoomBit_ = Nothing
        End If
        ' Example: a 2000 by 1500 source at 50% gives a 1000 by 750 zoomBit_.
        Dim width As Integer = Math.Round(Me.srcImg.Width * Me.zoom_)
        Dim height As Integer = Math.Round(Me.srcImg.Height * Me.zoom_)
        Me.zoomBit_ = New Bitmap(Me.srcImg, width, height)
        If Me.bit_ IsNot Nothing Then
            Me.bit_.Dispose()
        End If
        ' Any selection is dropped, since its coordinates belong to the old scale.
        Me.topX_ = -1
        Me.topY_ = 0
        Me.width_ = -1
        Me.height_ = 0
        Me.bit_ = New Bitmap(Me.zoomBit_)
        Me.PictureBox_Img.Image = Me.bit_
        Me.PictureBox_Img.Update()
        Me.time_ = Environment.TickCount
    End Sub

    Private Sub ToolStripComboBox_Zoom_Click(sender As Object, e As EventArgs) Handles ToolStripComboBox_Zoom.SelectedIndexChanged
        Dim str As String = Me.ToolStripComboBox_Zoom.SelectedItem
        ' Items are read as percentages, so "50%" becomes 50 and then a zoom_ of 0.5.
        str = str.Replace("%", "")
        zoom_ = CDbl(str) / 100.0
        Me.topX_ = -1
        Me.width_ = -1
        UpdateImage()
    End Sub

    Private Sub FormCertificate_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' 释放内存
        If Me.bit_ IsNot Nothing Then
            Me.bit_.Dispose()
        End If
        Me.bit_ = Nothing
        Me.PictureBox_Img.Image = Nothing
        If Me.zoomBit_ IsNot Nothing Then
            Me.zoomBit_.Dispose()
            Me.zoomBit_ = Nothing
        End If
        If Me.srcImg IsNot Nothing Then
            Me.srcImg.Dispose()
            Me.srcImg = Nothing
        End If
        GC.Collect()
    End Sub

    Private Sub ToolStripComboBox_Size_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox_Size.SelectedIndexChanged
        ' Resetting topX_ and width_ clears the selection; the next mouse move redraws the
        ' crosshair over the old marks.
        Dim sizeSet As KeyValuePair(Of Integer, Integer) = Me.vecSize(Me.ToolStripComboBox_Size.SelectedIndex)
        ' Writing the text boxes can raise their TextChanged handlers, which act only while the
        ' custom entry is selected; there a stored custom value is parsed back, and a 0 turns the
        ' box red.
        Me.ToolStripTextBox_MulWidth.Text = sizeSet.Key.ToString()
        Me.ToolStripTextBox_MulHeight.Text = sizeSet.Value.ToString()
        Me.rWidth_ = sizeSet.Key
        Me.rHeight_ = sizeSet.Value
        Me.topX_ = -1
        Me.width_ = -1
        ' A zero side is marked red; while rWidth_ or rHeight_ is zero the mouse handlers draw no
        ' rectangle, and the selection cannot be fixed.
        If sizeSet.Key = 0 Then
            Me.ToolStripTextBox_MulWidth.ForeColor = Color.Red
        Else
            Me.ToolStripTextBox_MulWidth.ForeColor = Color.Black
        End If
        If sizeSet.Value = 0 Then
            Me.ToolStripTextBox_MulHeight.ForeColor = Color.Red
        Else
            Me.ToolStripTextBox_MulHeight.ForeColor = Color.Black
        End If
        ' Only the last, custom entry lets the user type a size.
        If Me.ToolStripComboBox_Size.SelectedIndex + 1 <> Me.ToolStripComboBox_Size.Items.Count Then
            Me.ToolStripTextBox_MulWidth.Enabled = False
            Me.ToolStripTextBox_MulHeight.Enabled = False
        Else
            Me.ToolStripTextBox_MulWidth.Enabled = True
            Me.ToolStripTextBox_MulHeight.Enabled = True
        End If
    End Sub

    Private Sub ToolStripTextBox_MulWidth_TextChanged(sender As Object, e As EventArgs) Handles ToolStripTextBox_MulWidth.TextChanged
        If Me.ToolStripComboBox_Size.SelectedIndex + 1 = Me.ToolStripComboBox_Size.Items.Count Then
            Dim num As Integer
            If Integer.TryParse(sender.Text, num) Then
                ' Accepts 1 to 999999; anything else turns the box red and leaves rWidth_ and the
                ' stored custom size unchanged.
                If num > 0 And num < 1000000 Then
                    Dim height2 = Me.vecSize(Me.ToolStripComboBox_Size.Items.Count - 1).Value
                    ' KeyValuePair is immutable, so the custom entry is replaced by a new pair
                    ' that keeps the other side.
                    Me.vecSize.RemoveAt(Me.ToolStripComboBox_Size.Items.Count - 1)
                    Me.vecSize.Add(New KeyValuePair(Of Integer, Integer)(num, height2))
                    Me.rWidth_ = num
                    sender.ForeColor = Color.Black
                    Return
                End If
            End If
            sender.ForeColor = Color.Red
        End If
    End Sub

    Private Sub ToolStripTextBox_MulHeight_TextChanged(sender As Object, e As EventArgs) Handles ToolStripTextBox_MulHeight.TextChanged
        If Me.ToolStripComboBox_Size.SelectedIndex + 1 = Me.ToolStripComboBox_Size.Items.Count Then
            Dim num As Integer
            If Integer.TryParse(sender.Text, num) Then
                ' Same rule as the width box, keeping the stored width and updating rHeight_.
                If num > 0 And num < 1000000 Then
                    Dim width2 = Me.vecSize(Me.ToolStripComboBox_Size.Items.Count - 1).Key
                    Me.vecSize.RemoveAt(Me.ToolStripComboBox_Size.Items.Count - 1)
                    Me.vecSize.Add(New KeyValuePair(Of Integer, Integer)(width2, num))
                    Me.rHeight_ = num
                    sender.ForeColor = Color.Black
                    Return
                End If
            End If
            sender.ForeColor = Color.Red
        End If
    End Sub

    Private Sub PictureBox_Img_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox_Img.MouseClick
        If Me.zoomBit_ Is Nothing Then
            Return
        End If
        ' First click: the anchor is taken from the last shifted pointer position recorded by
        ' MouseMove.
        If Me.topX_ = -1 Then
            Me.topX_ = Me.mouseX_
            Me.topY_ = Me.mouseY_
        Else
            ' Second click: acts only while the rectangle is unfixed and both ratio sides are
            ' nonzero.
            If Me.width_ = -1 AndAlso (Me.rHeight_ <> 0 And Me.rWidth_ <> 0) Then
                Me.height_ = Math.Abs(Me.height_)
                ' height_ was set by MouseMove from the horizontal drag, and the width is
                ' recomputed from it. Example: at 33 by 48, a 66 px drag gave height_ 96, and
                ' 96*33/48 gives width_ 66; storing the Double in an Integer rounds it.
                Me.width_ = Me.height_ * 1.0 * Me.rWidth_ / Me.rHeight_
                ' The corner is taken from the anchor and the drag direction, so it is the upper
                ' left corner whichever way the drag went.
                Me.topX_ = If(mouseX_ > topX_, topX_, topX_ - Me.width_)
                Me.topY_ = If(mouseY_ > topY_, topY_, topY_ - Me.height_)
                ' The pushed time_ makes MouseMove calls reached through DoEvents return without
                ' drawing.
                Me.time_ += 200000
                Application.DoEvents()
                Me.bit_.Dispose()
                Me.bit_ = New Bitmap(Me.zoomBit_)
                Dim g As Graphics = Graphics.FromImage(Me.bit_)
                g.DrawRectangle(Me.pen_, Me.topX_, Me.topY_, Me.width_, Me.height_)
                g.Save()
                g.Dispose()
                Me.PictureBox_Img.Image = Me.bit_
                GC.Collect()
                Me.time_ = Environment.TickCount
            End If
        End If
    End Sub

    Private Sub PictureBox_Img_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox_Img.MouseMove
        If Me.zoomBit_ Is Nothing Then
            Return
        End If
        ' Stored even when the redraw below is throttled, so clicks always see the latest
        ' position.
        Me.mouseX_ = e.X - 8
        Me.mouseY_ = e.Y - 8

        ' Once width_ is set the rectangle is fixed, and moving no longer redraws.
        If Me.time_ + 64 > Environment.TickCount Or Me.width_ <> -1 Then
            Return
        End If
        ' No anchor yet, so a full crosshair is drawn through the pointer.
        If Me.topX_ = -1 Then
            Me.time_ += 200000
            Application.DoEvents()
            Me.bit_.Dispose()
            Me.bit_ = New Bitmap(Me.zoomBit_)
            Dim g As Graphics = Graphics.FromImage(Me.bit_)
            g.DrawLine(Me.pen_, New Point(0, Me.mouseY_), New Point(Me.bit_.Width, Me.mouseY_))
            g.DrawLine(Me.pen_, New Point(Me.mouseX_, 0), New Point(Me.mouseX_, Me.bit_.Height))
            g.Save()
            g.Dispose()
            Me.PictureBox_Img.Image = Me.bit_
            GC.Collect()
        ElseIf Me.width_ = -1 AndAlso (Me.rWidth_ <> 0 And Me.rHeight_ <> 0) Then
            Me.time_ += 200000
            Application.DoEvents()
            Me.bit_.Dispose()
            Me.bit_ = New Bitmap(Me.zoomBit_)
            ' This local width_ hides the field, and the height follows the ratio: a 66 px drag at
            ' 33 by 48 gives 66*48/33 = 96.
            Dim width_ = Math.Abs(Me.mouseX_ - topX_)
            Me.height_ = width_ * 1.0 * Me.rHeight_ / Me.rWidth_
            ' mouseY_ is moved onto the rectangle's lower or upper edge, so the line drawn and the
            ' next click follow the ratio rather than the real pointer height.
            If Me.mouseY_ > Me.topY_ Then
                Me.mouseY_ = Me.topY_ + Me.height_
            Else
                Me.mouseY_ = Me.topY_ - Me.height_
            End If
            Dim g As Graphics = Graphics.FromImage(Me.bit_)
            ' Math.Min gives the upper-left corner for a drag in any direction.
            g.DrawRectangle(Me.pen_, Math.Min(Me.mouseX_, Me.topX_), Math.Min(Me.mouseY_, Me.topY_), width_, Me.height_)
            g.DrawLine(Me.pen_, New Point(0, Me.mouseY_), New Point(Me.bit_.Width, Me.mouseY_))
            g.DrawLine(Me.pen_, New Point(Me.mouseX_, 0), New Point(Me.mouseX_, Me.bit_.Height))
            g.Save()
            g.Dispose()
            Me.PictureBox_Img.Image = Me.bit_
            GC.Collect()
        End If
        Me.time_ = Environment.TickCount
    End Sub

    Private Sub PictureBox_Img_DoubleClick(sender As Object, e As EventArgs) Handles PictureBox_Img.DoubleClick
        If Me.zoomBit_ Is Nothing Then
            Return
        End If
        ' time_ is pushed 2 s ahead during the reset, then restored; with topX_ and width_ at -1,
        ' the next move draws the crosshair again.
        Me.time_ = Environment.TickCount + 2000
        Me.topX_ = -1
        Me.width_ = -1
        Me.bit_.Dispose()
        Me.bit_ = New Bitmap(Me.zoomBit_)
        Me.PictureBox_Img.Image = Me.bit_
        GC.Collect()
        Me.time_ = Environment.TickCount
    End Sub

    Private Sub ToolStripButton_Save_Click(sender As Object, e As EventArgs) Handles ToolStripButton_Save.Click
        If Me.zoomBit_ Is Nothing Or Me.srcImg Is Nothing Then
            MessageBox.Show("没有数据可以保存", "出错")
            Return
        End If
        If Me.topX_ = -1 Or Me.width_ = -1 Then
            MessageBox.Show("没有正确选取截图区域", "出错")
            Return
        End If
        ' 局部放大到原图上的关系
        Dim sectX As Integer = Math.Round(Me.srcImg.Width * 1.0 * Me.topX_ / Me.bit_.Width)
        Dim sectY As Integer = Math.Round(Me.srcImg.Height * 1.0 * Me.topY_ / Me.bit_.Height)
        Dim sectWidth As Integer = Math.Round(Me.srcImg.Width * 1.0 * Me.width_ / Me.bit_.Width)
        ' Height comes from the scaled width and the chosen ratio, not from height_, so the output
        ' keeps the ratio: 132*48/33 = 192.
        Dim sectHeight As Integer = Math.Round(sectWidth * 1.0 * Me.rHeight_ / Me.rWidth_)
        ' 裁剪出所绘制的图像
        Dim sectBit As New Bitmap(sectWidth, sectHeight)
        Try
        Dim sg As Graphics = Graphics.FromImage(sectBit)
        ' Copies the source rectangle, at its own pixel size, to the origin of sectBit.
        sg.DrawImage(Me.srcImg, 0, 0, New Rectangle(sectX, sectY, sectWidth, sectHeight), GraphicsUnit.Pixel)
        sg.Save()
        sg.Dispose()
        Dim dlg = New SaveFileDialog
        dlg.Filter = "*.png|*.png|*.jpeg|*.jpeg"
        dlg.FileName = "Cut-" + ModuleFun.GetTimeString()
        If dlg.ShowDialog = DialogResult.OK Then
            Dim fileName As String = dlg.FileName
            ' Any name not ending in .png, compared in lower case, is saved as JPEG.
            If fileName.ToLower.EndsWith(".png") Then
                sectBit.Save(fileName, System.Drawing.Imaging.ImageFormat.Png)
            Else
                sectBit.Save(fileName, System.Drawing.Imaging.ImageFormat.Jpeg)
            End If
            MessageBox.Show("保存成功", "成功")
        End If
        Finally
        sectBit.Dispose() '释放资源
        End Try
        GC.Collect() '回收资源
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        ' Arrow keys act only while the pointer is below the top of the picture box and a
        ' rectangle is fixed.
        Dim belowPictureTop As Boolean = PictureBox_Img.PointToClient(MousePosition).Y > 0
        If belowPictureTop AndAlso (Not (Me.width_ = -1) And Not (Me.topX_ = -1) And Me.bit_ IsNot Nothing) Then
            If keyData = Keys.Left Then
                ' Left and up stop at 1, and returning False there passes the key on to normal
                ' processing; right and down have no limit.
                If Me.topX_ > 1 Then
                    Me.topX_ -= 1
                Else
                    Return False
                End If
            ElseIf keyData = Keys.Right Then
                Me.topX_ += 1
            ElseIf keyData = Keys.Up Then
                If Me.topY_ > 1 Then
                    Me.topY_ -= 1
                Else
                    Return False
                End If
            ElseIf keyData = Keys.Down Then
                Me.topY_ += 1
            Else
                Return False
            End If
            Me.time_ += 200000
            Application.DoEvents()
            Me.bit_.Dispose()
            Me.bit_ = New Bitmap(Me.zoomBit_)
            Dim g As Graphics = Graphics.FromImage(Me.bit_)
            g.DrawRectangle(Me.pen_, Me.topX_, Me.topY_, Me.width_, Me.height_)
            g.Save()
            g.Dispose()
            Me.PictureBox_Img.Image = Me.bit_
            GC.Collect()
            Me.time_ = Environment.TickCount
            ' True marks the key as handled, so the form does no further processing of it.
            Return True
        End If
        Return False
    End Function
End Class
