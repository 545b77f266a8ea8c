''' <summary>
''' Lets the user pick one point (funType 0) or two rectangle corners (funType 1) on a screen
''' snapshot, and appends them to data_ when confirmed. MMove records the offset cursor position and
''' draws guides, MClick stores that position and advances mouseIndex_, and LoadForm blocks in
''' ShowDialog until confirmation disposes the form.
''' </summary>
Public Class FormMouse
    Private bit_ As Bitmap
    Private currentTime_ As Integer = Environment.TickCount
    ''' <summary>
    ''' mouseIndex_ counts the points taken: 0 none, 1 after the first click, 2 after the second
    ''' (funType 1 only).
    ''' </summary>
    Private mousePoint_(1) As Point, mouseIndex_ As Integer = 0
    Private pen_ As New Pen(Brushes.Red, 2)

    Private mouseX_ As Integer, mouseY_ As Integer

    '仅用于计算管理
    Public funType As Byte = 0
    Public data_ As ArrayList

    Public Sub LoadForm()
        Icon = FormNumber.Icon
        TopMost = True
        SetTopLevel(True)
        Width = My.Computer.Screen.WorkingArea.Width
        Height = My.Computer.Screen.WorkingArea.Height
        bit_ = FormNumber.Run_Function.ImageCaptureScreen(0, 0, Width, Height)
        '初始化
        currentTime_ = Environment.TickCount
        mouseIndex_ = 0
        '开始打开
        PictureBox1.Image = bit_
        ShowDialog()
    End Sub
    ''' <summary>
    ''' Only rewinds the counter, so the next click overwrites the first point and the crosshair
    ''' redraws again.
    ''' </summary>
    Private Sub 重置ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 重置ToolStripMenuItem.Click
        mouseIndex_ = 0
    End Sub

    Private Sub 确定ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 确定ToolStripMenuItem.Click
        ' Points are added only when the count matches the mode; otherwise the form closes with
        ' data_ unchanged, which the caller must have set.
        If funType = 0 And mouseIndex_ = 1 Then
            data_.Add(mousePoint_(0))
        ElseIf funType = 1 And mouseIndex_ = 2 Then
            data_.Add(mousePoint_(0))
            data_.Add(mousePoint_(1))
        End If
        Dispose()
    End Sub

    ''' <summary>
    ''' Uses the position last recorded by MMove rather than e, so the stored point is the one
    ''' drawn.
    ''' </summary>
    Private Sub MClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        If mouseIndex_ = 0 Then
            mousePoint_(0).X = mouseX_
            mousePoint_(0).Y = mouseY_
            mouseIndex_ = 1
        ElseIf funType = 1 AndAlso mouseIndex_ = 1 Then
            mousePoint_(1).X = mouseX_
            mousePoint_(1).Y = mouseY_
            mouseIndex_ = 2
        End If
    End Sub
    Private Sub MMove(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseMove
        ' Redraws at most once every 64 ms; skipped moves leave mouseX_ and mouseY_ unchanged.
        If Environment.TickCount - currentTime_ < 64 Then Exit Sub
        '限速
        Dim bitDraw As Bitmap, drawFun As Graphics
        If mouseIndex_ = 0 Then
            '结点
            bitDraw = bit_.Clone()
            drawFun = Graphics.FromImage(bitDraw)
            SetHQForGraph(drawFun)
            ' A cursor at (110, 50) records (100, 40), where the crosshair lines meet.
            mouseX_ = e.X - 10
            mouseY_ = e.Y - 10
            drawFun.DrawLine(pen_, 0, mouseY_, bitDraw.Width, mouseY_)
            drawFun.DrawLine(pen_, mouseX_, 0, mouseX_, bitDraw.Height)
            drawFun.Dispose()
            Dim oldImage As Image = PictureBox1.Image
            PictureBox1.Image = bitDraw
            If oldImage IsNot Nothing AndAlso oldImage IsNot bit_ Then oldImage.Dispose()
        ElseIf funType = 1 AndAlso mouseIndex_ = 1 Then
            '支路
            bitDraw = bit_.Clone()
            drawFun = Graphics.FromImage(bitDraw)
            SetHQForGraph(drawFun)
            mouseX_ = e.X - 10
            mouseY_ = e.Y - 10
            ' First point (100, 40) and cursor (60, 90) give a rectangle at (60, 40), 40 wide and
            ' 50 high.
            drawFun.DrawRectangle(pen_,
                                  Math.Min(mouseX_, mousePoint_(0).X), Math.Min(mouseY_, mousePoint_(0).Y),
                                  Math.Abs(mouseX_ - mousePoint_(0).X), Math.Abs(mouseY_ - mousePoint_(0).Y))
            drawFun.Dispose()
            Dim oldImage As Image = PictureBox1.Image
            PictureBox1.Image = bitDraw
            If oldImage IsNot Nothing AndAlso oldImage IsNot bit_ Then oldImage.Dispose()
        End If
        currentTime_ = Environment.TickCount
    End Sub
End Class
