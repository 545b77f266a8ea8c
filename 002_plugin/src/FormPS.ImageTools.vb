' Menu and key handlers on the editor form that work on the bitmap at Bit_Current_Index of the
' selected layer in Layer. The pixel tools (color replace, weighted grayscale) share one sequence:
' check SelectLayerIndex, call NewBitAddLayer, fetch the current bitmap, edit it pixel by pixel
' with GetPixel/SetPixel, store it back and call NewDraw to repaint. Most of the other handlers
' set shared fields that the drawing code reads: brush size and shape, transparency, line angle,
' height-to-width ratio and colorA/colorB. The mode handlers switch DrawType, calling
' CloseDrawType before entering a new mode and recording the start tick in TimeLong. The
' screen-capture handlers add the captured image as a new layer and select it.
Imports System.Runtime.InteropServices
Imports System.Threading

Partial Public Class FormPS
    Inherits System.Windows.Forms.Form

    '色差多少以内就认为合格
    '替换颜色，色差小于replaceColorV则可以替换
    '被替换颜色

    '灰度比例

    '绘图类型,0 个图层操作,[1,3] 选择,拖动,画笔(直线,自由),4复制粘贴选择,5圆,[6,7,8] 文字插入,下一个ID=9
    '绘图计时
    '真实的图片

    '选择的X坐标
    '选择的X坐标
    '选择的3个坐标
    '划线颜色
    '划线坐标

    '移动时,是否一直按住shift
    '判断当前图片是否是从图层那重新复制过来的原图片

    '测量像素长测试长度比率


    '显示圆还是正方形
    '透明度0-100
    '填充的样子

    '画笔大小
    '画笔类型,1:圆形,3:正方形,4:三角形

    '划线的倾角

    '高宽比


    Private Sub ReplaceColor(isV As Boolean)
        ' -1 means no layer is selected, so there is nothing to edit.
        If SelectLayerIndex = -1 Then
            Exit Sub
        End If

        Dim i As Integer, j As Integer
        Dim Bit As Class_PS = Layer(SelectLayerIndex)

        ' These are the last valid pixel indexes, because the loops below run inclusively from 0.
        Dim pic_Width_Index As Integer = Bit.Bit(Bit.Bit_Current_Index).Width - 1
        Dim pic_Height_Index As Integer = Bit.Bit(Bit.Bit_Current_Index).Height - 1

        Dim g As Graphics = Nothing
        Dim pixelColor As Color = Nothing

        ' Bits is fetched only after this call, so the loops edit whichever bitmap is current once
        ' NewBitAddLayer returns.
        NewBitAddLayer(Bit, g)


        Dim Bits As Bitmap = Bit.Bit(Bit.Bit_Current_Index)
        ' Each channel difference is always taken as larger minus smaller, so the Byte never goes
        ' negative and stays within 0..255.
        Dim disValue As Byte = 0

        ' With isV True, pixels within the tolerance of colorB become colorA. With isV False,
        ' pixels outside the tolerance become colorA.
        If isV = True Then
            For i = 0 To pic_Width_Index Step 1
                For j = 0 To pic_Height_Index Step 1
                    pixelColor = Bits.GetPixel(i, j)
                    ' Alpha must match exactly, and the tolerance applies only to R, G and B. For
                    ' example, with colorB (255,100,100,100) and replaceColorV 10, a pixel
                    ' (255,105,95,110) has differences 5, 5 and 10, so it is replaced. A pixel
                    ' with alpha 254 is skipped whatever its color.
                    If pixelColor.A = colorB.A Then
                        '替换
                        '再判断色差
                        If pixelColor.R > colorB.R Then
                            disValue = pixelColor.R - colorB.R
                        Else
                            disValue = colorB.R - pixelColor.R
                        End If
                        If disValue <= replaceColorV Then
                            If pixelColor.G > colorB.G Then
                                disValue = pixelColor.G - colorB.G
                            Else
                                disValue = colorB.G - pixelColor.G
                            End If
                            If disValue <= replaceColorV Then
                                If pixelColor.B > colorB.B Then
                                    disValue = pixelColor.B - colorB.B
                                Else
                                    disValue = colorB.B - pixelColor.B
                                End If

                                If disValue <= replaceColorV Then
                                    Bits.SetPixel(i, j, colorA)
                                End If
                            End If
                        End If
                    End If
                Next
            Next
        Else
            For i = 0 To pic_Width_Index Step 1
                For j = 0 To pic_Height_Index Step 1
                    pixelColor = Bits.GetPixel(i, j)
                    ' Pixels whose alpha differs from colorB are left alone in this branch too, so
                    ' they are not counted as a different color.
                    If pixelColor.A = colorB.A Then
                        '替换
                        '再判断色差
                        If pixelColor.R > colorB.R Then
                            disValue = pixelColor.R - colorB.R
                        Else
                            disValue = colorB.R - pixelColor.R
                        End If
                        ' A single channel beyond the tolerance is enough to replace the pixel,
                        ' and Continue For skips the remaining channel checks.
                        If disValue > replaceColorV Then
                            Bits.SetPixel(i, j, colorA)
                            Continue For
                        End If
                        If pixelColor.G > colorB.G Then
                            disValue = pixelColor.G - colorB.G
                        Else
                            disValue = colorB.G - pixelColor.G
                        End If
                        If disValue > replaceColorV Then
                            Bits.SetPixel(i, j, colorA)
                            Continue For
                        End If
                        If pixelColor.B > colorB.B Then
                            disValue = pixelColor.B - colorB.B
                        Else
                            disValue = colorB.B - pixelColor.B
                        End If
                        If disValue > replaceColorV Then
                            Bits.SetPixel(i, j, colorA)
                            Continue For
                        End If
                    End If
                Next
            Next
        End If

        ' Stores the edited bitmap back in the current slot before NewDraw repaints.
        Bit.Bit(Bit.Bit_Current_Index) = Bits

        NewDraw()

    End Sub


    Private Sub 替换当前颜色ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 替换当前颜色ToolStripMenuItem.Click
        ReplaceColor(True)
    End Sub

    Private Sub 替换非当前颜色ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 替换非当前颜色ToolStripMenuItem.Click
        ReplaceColor(False)
    End Sub

    Private Sub 选取颜色为替换色ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 选取颜色为替换色ToolStripMenuItem.Click
        ' The three-argument FromArgb gives alpha 255, so the color set here is fully opaque.
        colorA = Color.FromArgb(Button_Color.BackColor.R, Button_Color.BackColor.G, Button_Color.BackColor.B)

    End Sub

    Private Sub 选取颜色为被替换色ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 选取颜色为被替换色ToolStripMenuItem.Click
        ' The three-argument FromArgb gives alpha 255, so ReplaceColor only matches opaque pixels
        ' against this color.
        colorB = Color.FromArgb(Button_Color.BackColor.R, Button_Color.BackColor.G, Button_Color.BackColor.B)

    End Sub

    ''' <summary>
    ''' Converts the current bitmap to gray, weighting R, G and B by grayR, grayG and grayB and
    ''' keeping each pixel's alpha.
    ''' </summary>
    Private Sub 执行ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 执行ToolStripMenuItem.Click
        If SelectLayerIndex = -1 Then
            Exit Sub
        End If

        Dim i As Integer, j As Integer
        Dim Bit As Class_PS = Layer(SelectLayerIndex)

        Dim pic_Width_Index As Integer = Bit.Bit(Bit.Bit_Current_Index).Width - 1
        Dim pic_Height_Index As Integer = Bit.Bit(Bit.Bit_Current_Index).Height - 1

        Dim g As Graphics = Nothing
        Dim pixelColor As Color = Nothing

        NewBitAddLayer(Bit, g)

        Dim color1 As Color
        Dim Bits As Bitmap = Bit.Bit(Bit.Bit_Current_Index)

        Dim fR As Double, fG As Double, fB As Double

        ' The weights are normalized to sum to 1. An all-zero ratio falls back to equal thirds,
        ' which also avoids dividing by zero.
        Dim total As Double = grayB + grayG + grayR
        If total < 0.00001 Then
            fR = 1.0 / 3.0
            fG = fR
            fB = fR
        Else
            fR = grayR / total
            fG = grayG / total
            fB = grayB / total
        End If

        ' The weights become 16.16 fixed point so the inner loop uses only integers. For ratio
        ' 3:6:1 this gives 19661, 39322 and 6554, and a pixel (100,200,50) gives 10158200 >> 16 =
        ' 155, the same as 0.3*100 + 0.6*200 + 0.1*50.
        Dim fR_1 As Integer = fR * 65536
        Dim fG_1 As Integer = fG * 65536
        Dim fB_1 As Integer = fB * 65536

        Dim temp_color As Integer = 0

        For i = 0 To pic_Width_Index Step 1
            For j = 0 To pic_Height_Index Step 1
                pixelColor = Bits.GetPixel(i, j)

                ' The largest possible sum is about 255 * 65537, which fits in an Integer.
                temp_color = (pixelColor.R * fR_1 + pixelColor.G * fG_1 + pixelColor.B * fB_1) >> 16
                ' The clamp keeps the result a valid channel value if rounding the weights pushes
                ' the sum past 255.
                If temp_color > 255 Then
                    temp_color = 255

                End If
                color1 = Color.FromArgb(pixelColor.A, temp_color, temp_color, temp_color)
                Bits.SetPixel(i, j, color1)

            Next
        Next

        Bit.Bit(Bit.Bit_Current_Index) = Bits

        NewDraw()
    End Sub

    Private Sub 参数ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 参数ToolStripMenuItem.Click
        ' Takes an R:G:B ratio. Spaces are removed and commas count as colons, so "3, 6, 1"
        ' becomes "3:6:1".
        Dim str As String = InputBoxStr("R:G:B比例", "比例", grayR.ToString & ":" & grayG.ToString & ":" & grayB.ToString, Me.Font)
        Dim vec() As String = str.Replace(" ", "").Replace(",", ":").Split(":")
        Dim nR As Single, nG As Single, nB As Single
        ' Needs exactly three parseable, non-negative numbers. Any other input shows the error and
        ' leaves the ratio unchanged. An all-zero ratio is accepted and later treated as equal
        ' weights.
        If vec.Length() = 3 Then
            If Single.TryParse(vec(0), nR) AndAlso Single.TryParse(vec(1), nG) AndAlso Single.TryParse(vec(2), nB) Then
                If nR >= 0 And nG >= 0 And nB >= 0 Then
                    grayR = nR
                    grayG = nG
                    grayB = nB
                    Exit Sub
                End If
            End If
        End If

        MessageBox.Show("参数有误")

    End Sub

    Private Sub ToolStripMenuItem47_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem47.Click
        ' The transparency is a percentage from 1 to 100. Byte.TryParse rejects negative values
        ' and values above 255, and an unchanged value is ignored.
        Dim str As String = InputBoxStr("范围[1,100]", "透明度", transparency_.ToString, Me.Font)
        If str <> "" Then
            Dim a As Byte
            If Byte.TryParse(str, a) Then
                If a > 0 And a < 101 And a <> transparency_ Then
                    transparency_ = a
                    ' Converts the percentage to an alpha byte. For example, 50 gives 127.5, which
                    ' Integer conversion rounds to 128.
                    Dim ta As Integer = transparency_ * 255 / 100
                    If ta > 255 Then
                        ta = 255
                    End If


                    ' The new alpha is applied only when a pen color exists, and the fill brush is
                    ' set to the same color.
                    If DrawLineColor IsNot Nothing Then
                        DrawLineColor.Color = Color.FromArgb(ta, DrawLineColor.Color.R, DrawLineColor.Color.G, DrawLineColor.Color.B)
                        DrawLineFill.Color = DrawLineColor.Color
                    End If


                End If

            End If

        End If
    End Sub

    Private Sub 开启ToolStripMenuItem14_Click(sender As Object, e As EventArgs) Handles 开启ToolStripMenuItem14.Click

        ' Mode 22 needs a selected layer. Choosing the item again while the mode is active
        ' switches back to DrawType 0 and repaints.
        If DrawType <> 22 And SelectLayerIndex <> -1 Then
            CloseDrawType()
            DrawType = 22
            开启ToolStripMenuItem14.Text = "关闭"

            ' Three points are reset. X = -1 marks a point that has not been placed yet.
            ReDim LinePoint(2)
            LinePoint(0).X = -1
            LinePoint(1).X = -1
            LinePoint(2).X = -1

            Me.TimeLong = Environment.TickCount
        ElseIf DrawType = 22 Then
            开启ToolStripMenuItem14.Text = "开启"
            DrawType = 0
            NewDraw()
        End If

    End Sub


    Private Sub 比率ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 比率ToolStripMenuItem1.Click
        ' The rate is the real length of one pixel. Any parseable Double is stored, including zero
        ' or a negative value.
        Dim str As String = InputBoxStr("比率 = 实际长度 : 1个像素", "比率", Me.Test_Length_Rate.ToString, Me.Font)
        Dim a As Double
        If Double.TryParse(str, a) Then

            Me.Test_Length_Rate = a

        End If

    End Sub

    Private Sub 显示圆ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 显示圆ToolStripMenuItem.Click
        ' Flips the flag and updates the menu text so it offers the opposite action.
        Me.isShowCircle_ = Not Me.isShowCircle_
        If Me.isShowCircle_ Then
            Me.显示圆ToolStripMenuItem.Text = "关闭显示圆"
        Else
            Me.显示圆ToolStripMenuItem.Text = "显示圆"

        End If

    End Sub

    Private Sub 开启ToolStripMenuItem15_Click(sender As Object, e As EventArgs) Handles 开启ToolStripMenuItem15.Click

        ' Same toggle as mode 22, with the same three-point reset, for mode 23.
        If DrawType <> 23 And SelectLayerIndex <> -1 Then
            CloseDrawType()
            DrawType = 23
            开启ToolStripMenuItem15.Text = "关闭"

            ReDim LinePoint(2)
            LinePoint(0).X = -1
            LinePoint(1).X = -1
            LinePoint(2).X = -1

            Me.TimeLong = Environment.TickCount
        ElseIf DrawType = 23 Then
            开启ToolStripMenuItem15.Text = "开启"
            DrawType = 0
            NewDraw()
        End If
    End Sub

    ''' <summary>
    ''' Counts pixels whose full ARGB value equals the pen color, so alpha must match too. At 50%
    ''' transparency the pen alpha is 128, and opaque pixels of the same RGB are not counted.
    ''' </summary>
    Private Sub ToolStripMenuItem50_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem50.Click
        If SelectLayerIndex < 0 Then
            Exit Sub
        End If

        Dim Layer_ As Class_PS = Layer(SelectLayerIndex)
        If Layer_ Is Nothing Then
            Exit Sub
        End If

        Dim Bits As Bitmap = Layer_.Bit(Layer_.Bit_Current_Index)
        Dim value = Me.DrawLineColor.Color.ToArgb
        Dim i, j As Integer
        Dim total As Integer = 0
        For i = 0 To Bits.Width - 1
            For j = 0 To Bits.Height - 1
                If Bits.GetPixel(i, j).ToArgb = value Then
                    total += 1
                End If
            Next
        Next

        MessageBox.Show("和颜色一致的像素点个数为:" & total.ToString)

    End Sub

    Private Sub 开启ToolStripMenuItem16_Click(sender As Object, e As EventArgs) Handles 开启ToolStripMenuItem16.Click
        ' Mode 24 resets tempType_ before CloseDrawType and does not reset LinePoint.
        If DrawType <> 24 And SelectLayerIndex <> -1 Then
            Me.tempType_ = 0
            CloseDrawType()
            DrawType = 24
            开启ToolStripMenuItem16.Text = "关闭"
            TimeLong = Environment.TickCount
        ElseIf DrawType = 24 Then
            开启ToolStripMenuItem16.Text = "开启"
            DrawType = 0
            NewDraw()
        End If
    End Sub

    Private Sub 开启ToolStripMenuItem17_Click(sender As Object, e As EventArgs) Handles 开启ToolStripMenuItem17.Click
        ' Same toggle as mode 24, with tempType_ reset, for mode 25.
        If DrawType <> 25 And SelectLayerIndex <> -1 Then
            Me.tempType_ = 0
            CloseDrawType()
            DrawType = 25
            开启ToolStripMenuItem17.Text = "关闭"
            TimeLong = Environment.TickCount
        ElseIf DrawType = 25 Then
            开启ToolStripMenuItem17.Text = "开启"
            DrawType = 0
            NewDraw()
        End If
    End Sub


    Private Sub 大小ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 大小ToolStripMenuItem.Click
        ' Only the lower bound is enforced, so values above 1000 are accepted despite the prompt.
        Dim str As String = InputBoxStr("[1,1000]", "大小", drawPointSize_.ToString, Me.Font)
        If str <> "" Then
            Dim a As Integer
            If Integer.TryParse(str, a) Then
                If a > 0 Then
                    drawPointSize_ = a

                End If

            End If
        End If

    End Sub

    Private Sub 圆形ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 圆形ToolStripMenuItem1.Click
        ' Brush shape codes 1 to 4 are set by the four shape items. Code 2 comes from
        ' ToolStripMenuItem53.
        drawPointType_ = 1
    End Sub

    Private Sub ToolStripMenuItem53_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem53.Click
        drawPointType_ = 2

    End Sub

    Private Sub 正方形ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 正方形ToolStripMenuItem.Click
        drawPointType_ = 3
    End Sub

    Private Sub 三角形ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 三角形ToolStripMenuItem.Click
        drawPointType_ = 4
    End Sub

    Private Sub 倾角ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 倾角ToolStripMenuItem.Click
        ' The angle is shown in degrees and stored in radians.
        Dim str As String = InputBoxStr("倾角不在[-180,180]之间进行设置,则不强制倾斜", 倾角ToolStripMenuItem.Text, (Me.drawLineAngle / Math.PI * 180).ToString, Me.Font)
        Dim angle As Double
        If Double.TryParse(str, angle) Then
            ' Input beyond ±180 stores the fixed constant and leaves drawLinek unchanged. The
            ' prompt describes this case as not forcing the tilt.
            If angle > 180 Or angle < -180 Then
                Me.drawLineAngle = -6.5973445725385655
            Else
                Me.drawLineAngle = angle / 180 * Math.PI
                ' Near-horizontal angles use -angle, and the rest use angle minus 90°. Either way
                ' the argument to math_tan lies within 45° of a multiple of 180°. For example, 30°
                ' gives math_tan(-π/6), and 90° gives math_tan(0).
                If Math.Abs(angle) <= 45 Or Math.Abs(angle) > 135 Then
                    Me.drawLinek = math_tan(-Me.drawLineAngle)
                Else
                    Me.drawLinek = math_tan(Me.drawLineAngle - Math.PI / 2)
                End If

            End If
        End If

    End Sub

    Private Sub FormPS_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Disposes the font collection and every non-null layer when the form closes.
        Me.vecFonts_.Dispose()

        For Each p In Me.Layer
            If p IsNot Nothing Then
                p.Dispose()
            End If

        Next

    End Sub


    Private Sub ToolStripMenuItem54_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem54.Click
        If SelectLayerIndex < 0 Then
            Exit Sub
        End If

        Dim S As New SaveFileDialog
        ' The filter lists PNG first. Below, the format is chosen from the typed name: a name
        ' ending in "png" is saved as PNG, and anything else as JPEG.
        S.Filter = "*.png|*.png|*.jpeg|*.jpeg"
        S.FileName = GetTimeString()
        If S.ShowDialog = Windows.Forms.DialogResult.OK Then
            If S.FileName.ToLower.EndsWith("png") Then
                Layer(SelectLayerIndex).Bit(Layer(SelectLayerIndex).Bit_Current_Index).Save(S.FileName, System.Drawing.Imaging.ImageFormat.Png)

            Else
                Layer(SelectLayerIndex).Bit(Layer(SelectLayerIndex).Bit_Current_Index).Save(S.FileName, System.Drawing.Imaging.ImageFormat.Jpeg)

            End If

            ' After saving, the new file is passed to GotoFileAndSelectFile.
            GotoFileAndSelectFile(S.FileName)

        End If

    End Sub

    Private Sub ToolStripMenuItem56_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem56.Click


        ' Mode 26 starts with the selection markers set to -1, meaning nothing is selected. This
        ' item does not change its text or toggle the mode off.
        If SelectLayerIndex <> -1 Then

            CloseDrawType()

            Me.Select_P(0).X = -1
            Me.Select_x1 = -1
            Me.Select_x2 = -1

            DrawType = 26
            TimeLong = Environment.TickCount
        End If

    End Sub

    Private Sub 长宽比ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 长宽比ToolStripMenuItem.Click
        ' Expects "height, width". Both values must be above 1e-12 and their ratio under 1000:1;
        ' otherwise the input is silently ignored. For example, "3,2" is accepted and "1,2000" is
        ' not.
        Dim str As String = InputBoxStr("设置高宽比", "设置", Me.rectHeight_.ToString + ", " + Me.rectWidth_.ToString, Me.Font)
        Dim vecValue() As String = str.Split(",")

        Dim t1 As Double
        Dim t2 As Double
        If vecValue.Length = 2 Then
            ' And, not AndAlso, so both values are parsed even if the first parse fails.
            If Double.TryParse(vecValue(0), t1) And Double.TryParse(vecValue(1), t2) Then
                If t1 > 0.000000000001 And t2 > 0.000000000001 Then
                    If Math.Max(t1, t2) < Math.Min(t1, t2) * 1000 Then
                        Me.rectHeight_ = t1
                        Me.rectWidth_ = t2

                    End If

                End If

            End If

        End If

    End Sub

    Private Sub 寸照ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 寸照ToolStripMenuItem.Click
        ' The presets below only set rectHeight_ and rectWidth_. The drawing code reads them as a
        ' height-to-width ratio.
        Me.rectHeight_ = 35
        Me.rectWidth_ = 25

    End Sub

    Private Sub 寸照ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 寸照ToolStripMenuItem1.Click
        Me.rectHeight_ = 49
        Me.rectWidth_ = 35

    End Sub

    ''' <summary>
    ''' The A-series presets use the standard paper sizes in millimetres, here 420 × 297.
    ''' </summary>
    Private Sub A3纸张ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles A3纸张ToolStripMenuItem.Click
        Me.rectHeight_ = 420
        Me.rectWidth_ = 297

    End Sub

    Private Sub A4纸张ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles A4纸张ToolStripMenuItem.Click
        Me.rectHeight_ = 297
        Me.rectWidth_ = 210

    End Sub

    Private Sub A5纸张ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles A5纸张ToolStripMenuItem.Click
        Me.rectHeight_ = 210
        Me.rectWidth_ = 148

    End Sub

    Private Sub ToolStripMenuItem57_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem57.Click
        Me.rectHeight_ = 127
        Me.rectWidth_ = 89

    End Sub

    Private Sub ToolStripMenuItem58_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem58.Click
        Me.rectHeight_ = 152
        Me.rectWidth_ = 102

    End Sub

    Private Sub ToolStripMenuItem59_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem59.Click
        Me.rectHeight_ = 48
        Me.rectWidth_ = 33

    End Sub

    Private Sub 黄金分割ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 黄金分割ToolStripMenuItem.Click
        ' Golden-section preset: 0.618 : 0.382, a ratio of about 1.618.
        Me.rectHeight_ = 0.618033988749895
        Me.rectWidth_ = 0.381966011250105

    End Sub

    Private Sub 证件制图ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 证件制图ToolStripMenuItem.Click
        ' The child form gets its own Bitmap copy of bit0, or no image when bit0 is Nothing.
        Dim child As New FormCertificate
        If Me.bit0 IsNot Nothing Then
            child.srcImg = New Bitmap(bit0)

        End If
        child.Show()

    End Sub

    ''' <summary>
    ''' Captures the whole primary screen, passes it through BitNorm and adds it as a layer. All
    ''' list items are then deselected and the last entry of Layer is selected, both in
    ''' SelectLayerIndex and in the list view.
    ''' </summary>
    Private Sub CaptureScreen()
        ' 捕获屏幕
        Dim bit = My.Forms.FormNumber.Run_Function.ImageCaptureScreen(0, 0, Screen.PrimaryScreen.Bounds.Width, Screen.PrimaryScreen.Bounds.Height)
        bit = BitNorm(bit)
        Me.NewLayer(bit)

        For Each item In Me.ListView_Layer.Items
            item.Selected = False

        Next

        Me.SelectLayerIndex = Layer.Length - 1

        Me.ListView_Layer.Items.Item(Me.SelectLayerIndex).Selected = True

    End Sub

    '隐藏窗体后截屏
    Private Sub 隐藏截屏ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 隐藏截屏ToolStripMenuItem.Click
        ' After hiding, messages are pumped six times about 32 ms apart, roughly 192 ms, so the
        ' form is gone from the screen before the capture.
        Me.Hide()

        For i As Integer = 1 To 6 Step 1
            Threading.Thread.Sleep(32)
            Application.DoEvents()

        Next


        CaptureScreen()

        ' The form is shown again and given a message pump before the layer list takes focus.
        MyBase.Show()
        Application.DoEvents()
        Me.ListView_Layer.Focus()

    End Sub

    Private Sub 直接截屏ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 直接截屏ToolStripMenuItem.Click
        CaptureScreen()
        Me.ListView_Layer.Focus()

    End Sub

    Private Sub ToolStripMenuItem60_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem60.Click
        隐藏截屏ToolStripMenuItem_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Every key is forwarded to KeyDownFun. The Shift state is recorded only in DrawType 0, where
    ''' moves read it.
    ''' </summary>
    Private Sub FormPS_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles Me.PreviewKeyDown
        Me.KeyDownFun(e.KeyValue, e.Control)

        If DrawType = 0 Then
            Me.Shift_Key = e.Shift

        End If

    End Sub

    Private Sub 开启ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 开启ToolStripMenuItem.Click
        ' Mode 6 toggles like the others and resets Line_x to -1 on entry.
        If DrawType <> 6 And SelectLayerIndex <> -1 Then
            CloseDrawType()
            DrawType = 6
            开启ToolStripMenuItem.Text = "关闭"
            Line_x = -1
            TimeLong = Environment.TickCount
        ElseIf DrawType = 6 Then
            开启ToolStripMenuItem.Text = "开启"
            DrawType = 0
            NewDraw()
        End If
    End Sub

    Private Sub ListView_Layer_KeyDown(sender As Object, e As KeyEventArgs) Handles ListView_Layer.KeyDown
        KeyDownFun(e.KeyValue, e.Control)

    End Sub

    ''' <summary>
    ''' Ends color picking, which applies only in DrawType 1. It builds the fill and pen from the
    ''' button color with the transparency alpha, unchecks the color box and restores the picture
    ''' box to bit0.
    ''' </summary>
    Private Sub 拾取ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 拾取ToolStripMenuItem.Click
        If DrawType = 1 Then
            DrawType = 0

            Dim ta As Integer = transparency_ * 255 / 100
            If ta > 255 Then
                ta = 255
            End If
            DrawLineFill.Color = Color.FromArgb(ta, Button_Color.BackColor.R, Button_Color.BackColor.G, Button_Color.BackColor.B)
            DrawLineColor.Color = DrawLineFill.Color
            CheckBox_Color.Checked = False
            PictureBox_PS.Image = bit0
            Image_Is_From_Layer = True

        End If
    End Sub

End Class
