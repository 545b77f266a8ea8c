' Renders a 3D scene of a DrawCyclinder3D and any number of DrawPoints clouds into PictureBox1,
' re-rendering on a background thread whenever a display setting changes. Callers add geometry
' with SetCyclinder and AddPoints, then call DispShow, which copies the scene's settings into the
' controls, prepares the scene and shows the form. The vIsSet_ flag is shared by every handler: it
' blocks a new render while one is running and silences handlers while controls are being set from
' code. Each point cloud gets a generated check box, mapped to its DrawPoints, that toggles its
' visibility.
Imports Module3D

Public Class FormSpecimen3D

    Dim vObj_ As Draw3D = Nothing
    Dim vCyclinder_ As DrawCyclinder3D = Nothing
    ''' <summary>
    ''' Point clouds in insertion order, kept so the point size can be applied to each of them.
    ''' </summary>
    Dim vecPoints_ As New List(Of DrawPoints)
    Dim mapCheck_ As New Dictionary(Of CheckBox, DrawPoints)
    Dim vIsSet_ As Boolean = False
    ''' <summary>
    ''' TickCount of the last render started by a resize, used to throttle redraws.
    ''' </summary>
    Dim vTime_ As Long = 0
    ''' <summary>
    ''' Only one render runs at a time; the flag is raised here, before the thread starts, so a
    ''' second call arriving in between is refused.
    ''' </summary>
    Private Sub Draw()
        If vIsSet_ Or vObj_ Is Nothing Then
            Exit Sub
        End If
        vIsSet_ = True
        Dim vDraw_td As New Threading.Thread(AddressOf DrawThread)
        vDraw_td.Start()
    End Sub
    Private Sub DrawThread()
        vIsSet_ = True

        ' Runs on the UI thread: disposes the previous bitmap before showing the new one so that
        ' each frame's bitmap is released.
        Dim vDrawA_Act As Action(Of Bitmap) = Sub(t As Bitmap)

                                                  If Not (PictureBox1.Image Is Nothing) Then
                                                      PictureBox1.Image.Dispose()
                                                  End If
                                                  PictureBox1.Image = t
                                                  PictureBox1.Refresh()
                                                  GC.Collect()
                                              End Sub

        ' The scene is drawn on the worker thread at the picture box's current size.
        Dim vBit As Bitmap = vObj_.DrawBit(PictureBox1.Width, PictureBox1.Height)

        vIsSet_ = False
        ' A render that ends after the form is closed has no window to hand its image to.
        If IsDisposed Then Return
        ' Exceptions raised while the form is being torn down between the check above and the
        ' Invoke call are swallowed, so the frame is dropped.
        Try
            If Me.InvokeRequired Then
                Me.Invoke(vDrawA_Act, vBit)
            Else
                vDrawA_Act.Invoke(vBit)
            End If
        Catch ex As ObjectDisposedException
        Catch ex As InvalidOperationException
        End Try

    End Sub

    ''' <summary>
    ''' The scene is created on first use; each call adds another object to it, while vCyclinder_
    ''' refers only to the latest one.
    ''' </summary>
    Public Sub SetCyclinder(cx As Double, cy As Double, cz As Double, r As Double, h As Double)
        vCyclinder_ = New DrawCyclinder3D(cx, cy, cz, r, h)
        If vObj_ Is Nothing Then
            vObj_ = New Draw3D
        End If
        vObj_.AddObj(vCyclinder_)
    End Sub
    Public Sub AddPoints(ByRef xyz(,) As Double)
        Dim vPoints As New DrawPoints(xyz)
        vecPoints_.Add(vPoints)
        If vObj_ Is Nothing Then
            vObj_ = New Draw3D
        End If
        vObj_.AddObj(vPoints)
        Dim vCheck As New CheckBox
        vCheck.Checked = True
        ' Labels are 1-based, so the first cloud is numbered 1.
        vCheck.Text = "显示第" & (mapCheck_.Count + 1).ToString() & "点云"
        vCheck.Font = CheckBox_dispZ.Font
        vCheck.Anchor = CheckBox_dispZ.Anchor
        vCheck.CheckAlign = ContentAlignment.MiddleRight
        ' Width grows with the digit count of the label's number, e.g. the 10th cloud (Count 9)
        ' adds 2 font sizes.
        vCheck.Width = CInt(CheckBox_DispColorBar.Width + GetNum() * vCheck.Font.Size - 1)
        vCheck.Left = Me.Panel1.Width - vCheck.Width - 43
        ' Rows stack downward from 0, spaced by the gap between the two designer check boxes.
        vCheck.Top = mapCheck_.Count * (CheckBox_DispColorBar.Top - CheckBox_dispZ.Top)
        mapCheck_.Add(vCheck, vPoints)
        AddHandler vCheck.CheckedChanged, AddressOf CheckBox_CheckedChanged
        vCheck.Visible = True
        Me.Panel1.Controls.Add(vCheck)
        Me.Panel1.Refresh()
    End Sub

    ''' <summary>
    ''' Returns the digit count of the next cloud number, e.g. 100 gives 3; from 100000 up it is
    ''' computed with Log10.
    ''' </summary>
    Private Function GetNum() As Integer
        Dim vN As Integer = mapCheck_.Count + 1
        If vN < 10 Then
            Return 1
        ElseIf vN < 100 Then
            Return 2
        ElseIf vN < 1000 Then
            Return 3
        ElseIf vN < 10000 Then
            Return 4
        ElseIf vN < 100000 Then
            Return 5
        End If
        Return CInt(Math.Floor(Math.Log10(vN)) + 1)
    End Function

    Private Sub CheckBox_CheckedChanged(sender As CheckBox, e As EventArgs)

        ' A toggle made while a render runs is not applied to the cloud.
        If vIsSet_ Then Exit Sub
        mapCheck_.Item(sender).vIsShow = sender.Checked
        Draw()
    End Sub

    ''' <summary>
    ''' vObj_ is dereferenced, so SetCyclinder or AddPoints must have been called first. The flag
    ''' stays raised while controls are filled so their handlers do not each start a render.
    ''' </summary>
    Public Sub DispShow()
        vIsSet_ = True
        If Not (vCyclinder_ Is Nothing) Then
            Me.Button_FillColor.BackColor = vCyclinder_.FillColor.Color
            Me.Button_TopColor.BackColor = vCyclinder_.RectColor.Color
            Me.CheckBox_dispZ.Checked = vCyclinder_.vDrawAxis
        End If
        Me.NumericUpDown_Angle1.Value = CDec(vObj_.vFrontZ_)
        Me.NumericUpDown_Angle2.Value = CDec(vObj_.vTopZ_)
        vObj_.vFont = Me.Font
        Me.CheckBox_DispColorBar.Checked = vObj_.vIsDrawColorBar
        vObj_.Init()
        vObj_.UpdateData()
        vIsSet_ = False
        Draw()
        Me.Show()
    End Sub
    Private Sub Button_save_Click(sender As Object, e As EventArgs) Handles Button_save.Click
        ' Saving is offered only once a frame has been drawn.
        If Not (Me.PictureBox1.Image Is Nothing) Then
            Dim vSave As New SaveFileDialog
            vSave.Filter = "*.png|*.png"
            If (vSave.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                Me.PictureBox1.Image.Save(vSave.FileName, System.Drawing.Imaging.ImageFormat.Png)
                MessageBox.Show("保存成功", "成功")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads and writes the DrawCyclinder3D's FillColor; does nothing before any SetCyclinder or
    ''' while a render runs.
    ''' </summary>
    Private Sub Button_TopColor_Click(sender As Object, e As EventArgs) Handles Button_TopColor.Click
        Dim vColor As New ColorDialog
        If vIsSet_ Then Exit Sub
        If vCyclinder_ Is Nothing Then
            Exit Sub
        End If
        vColor.Color = vCyclinder_.FillColor.Color
        If vColor.ShowDialog() = Windows.Forms.DialogResult.OK Then
            vCyclinder_.FillColor.Color = vColor.Color
            Me.Button_TopColor.BackColor = vColor.Color
            Draw()
        End If
    End Sub

    ''' <summary>
    ''' Reads and writes the DrawCyclinder3D's RectColor.
    ''' </summary>
    Private Sub Button_FillColor_Click(sender As Object, e As EventArgs) Handles Button_FillColor.Click
        If vIsSet_ Then Exit Sub
        Dim vColor As New ColorDialog
        If vCyclinder_ Is Nothing Then
            Exit Sub
        End If
        vColor.Color = vCyclinder_.RectColor.Color
        If vColor.ShowDialog() = Windows.Forms.DialogResult.OK Then
            vCyclinder_.RectColor.Color = vColor.Color
            Me.Button_FillColor.BackColor = vColor.Color
            Draw()
        End If
    End Sub

    Private Sub CheckBox_dispZ_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_dispZ.CheckedChanged
        If vCyclinder_ Is Nothing Or vIsSet_ Then
            Exit Sub
        End If
        vCyclinder_.vDrawAxis = Me.CheckBox_dispZ.Checked
        Draw()
    End Sub

    Private Sub CheckBox_DispColorBar_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_DispColorBar.CheckedChanged
        If vObj_ Is Nothing Or vIsSet_ Then
            Exit Sub
        End If
        vObj_.vIsDrawColorBar = Me.CheckBox_DispColorBar.Checked
        Draw()
    End Sub

    Private Sub NumericUpDown_Angle1_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_Angle1.ValueChanged
        If vIsSet_ Then Exit Sub
        ' Wraps the angle: stepping past 180 gives -180 and past -180 gives 180. The raised flag
        ' makes the handler call set off by the reassignment exit at once, and this call goes on
        ' with the wrapped value.
        If Me.NumericUpDown_Angle1.Value = 181 Then
            vIsSet_ = True
            NumericUpDown_Angle1.Value = -180
            vIsSet_ = False
        ElseIf NumericUpDown_Angle1.Value = -181 Then
            vIsSet_ = True
            NumericUpDown_Angle1.Value = 180
            vIsSet_ = False
        End If
        If vObj_ Is Nothing Then
            Exit Sub
        End If
        vObj_.vFrontZ_ = Convert.ToDouble(Me.NumericUpDown_Angle1.Value)
        ' The view is recomputed from the new angle before rendering.
        vObj_.UpdateData()
        Draw()
    End Sub

    Private Sub NumericUpDown_Angle2_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_Angle2.ValueChanged
        If vIsSet_ Then Exit Sub
        If Me.NumericUpDown_Angle2.Value = 181 Then
            vIsSet_ = True
            NumericUpDown_Angle2.Value = -180
            vIsSet_ = False
        ElseIf Me.NumericUpDown_Angle2.Value = -181 Then
            vIsSet_ = True
            NumericUpDown_Angle2.Value = 180
            vIsSet_ = False
        End If
        If vObj_ Is Nothing Then
            Exit Sub
        End If
        vObj_.vTopZ_ = Convert.ToDouble(Me.NumericUpDown_Angle2.Value)
        vObj_.UpdateData()
        Draw()
    End Sub

    Private Sub NumericUpDown_FontSize_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_FontSize.ValueChanged
        If vIsSet_ Then Exit Sub
        Dim v As Integer = Convert.ToInt32(Me.NumericUpDown_FontSize.Value)
        ' One value sets the point size of every cloud.
        For Each vItem As DrawPoints In vecPoints_
            vItem.SetPointSize(v)
        Next
        Draw()
    End Sub

    Private Sub FormSpecimen3D_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        ' Redraws at most once per 128 ms and only above 100x100 pixels, e.g. last render at tick
        ' 1000: a resize at 1100 is skipped, one at 1130 renders.
        If Me.Width > 100 And Me.Height > 100 And System.Environment.TickCount > vTime_ + 128 Then
            Draw()
            vTime_ = System.Environment.TickCount
        End If
    End Sub
End Class
