' Turns menu, checkbox, colour-button and canvas clicks into edits of a layered image editor.
' Opening a file or creating a blank canvas resets the layer list and starts it with one bitmap.
' The colour controls set the shared line and fill colours and the current DrawType.
' PictureBox_PS_Click then runs a small click-counting state machine for each DrawType. Fields
' such as Line_x, LinePoint, Select_x1 and Select_P use -1 to mean "no point picked yet". Finished
' shapes are drawn onto the selected layer in that layer's own coordinates. Preview-only results
' are drawn on a copy of bit0 and shown in the picture box.
Option Explicit On
Imports System.Math
Imports System.Drawing.Drawing2D
Imports MathSwordDraw.MathSwordDraw
Imports TalteVio
Partial Public Class FormPS
    Inherits Form

    Private Sub 打开ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 打开ToolStripMenuItem1.Click
        Dim FileDig As New OpenFileDialog
        ' The text before the bar is what the dialog shows, and the part after it is the real
        ' pattern, which also accepts .JPG files.
        FileDig.Filter = "*.PNG;*.JPEG|*.PNG;*.JPEG;*.JPG"
        If FileDig.ShowDialog = Windows.Forms.DialogResult.OK Then
            NewFile(FileDig.FileName, True)
        End If
    End Sub

    ''' <summary>
    ''' Loads an image file as the only layer of a fresh document. isTip decides whether a load
    ''' failure is reported to the user; either way the current document is left untouched on
    ''' failure.
    ''' </summary>
    Private Sub NewFile(ByVal f As String, ByVal isTip As Boolean)
        Dim B As Bitmap
        Try
            ' Any load failure, such as a missing file or an unreadable format, is caught here and
            ' returns before any state is reset.
            B = Bitmap.FromFile(f)
        Catch ex As Exception
            If isTip Then
                MessageBox.Show("文件无法识别:" + ex.Message)
            End If
            Exit Sub
        End Try
        B = BitNorm(B)
        ' The layer array and the list view are emptied before NewLayer, so the opened image is
        ' the only layer listed.
        ReDim Layer(0)
        ListView_Layer.Items.Clear()

        CloseDrawType()
        DrawType = 0
        ' Clears the rectangle selection (-1 means no first corner) and shrinks the polygon
        ' selection back to its single spare slot.
        Select_x1 = -1
        ReDim Select_P(0)
        NewLayer(B)
        SelectLayerIndex = 0
    End Sub

    Private Sub 新建ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 新建ToolStripMenuItem.Click
        ' Spaces are removed before splitting, so "1024, 768" becomes "1024,768" and gives w =
        ' 1024 and h = 768. A single number such as "800" gives one part, and the dialog then does
        ' nothing.
        Dim s1() As String = InputBoxStr("输入像素宽与像素高", "新建", "800,600", Font).Replace(" ", "").Split(",")
        Dim w, h As Integer
        Dim B As Bitmap
        ' Both sizes must parse and be at least 2; anything else, including a third value,
        ' silently cancels the new canvas.
        If s1.Length = 2 AndAlso Integer.TryParse(s1(0), w) AndAlso Integer.TryParse(s1(1), h) AndAlso w > 1 And h > 1 Then
            B = New Bitmap(w, h)

            ' Comparing ARGB values means any colour equal to Color.Transparent leaves the new
            ' bitmap fully transparent rather than cleared to a colour.
            If DrawLineColor.Color.ToArgb <> Color.Transparent.ToArgb Then
                With Graphics.FromImage(B)
                    .Clear(DrawLineColor.Color)
                    .Save()
                    .Dispose()
                End With
            End If
            ReDim Layer(0)
            ListView_Layer.Items.Clear()

            CloseDrawType()
            NewLayer(B)
            SelectLayerIndex = 0
            ' bit0 keeps its own copy of the starting image, and the click previews below copy and
            ' draw over it.
            bit0 = New Bitmap(B)
        End If

    End Sub

    ''' <summary>
    ''' Transparent mode sets both the line and the fill colour to Color.Transparent and leaves any
    ''' drawing mode. Unchecking CheckBox_Color re-enters its handler, which then changes nothing
    ''' because the box is no longer checked.
    ''' </summary>
    Private Sub CheckBox_T_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_T.CheckedChanged
        If CheckBox_T.Checked Then
            DrawLineFill.Color = Color.Transparent
            DrawLineColor.Color = Color.Transparent
            Button_Color.BackColor = DrawLineFill.Color

            DrawType = 0
            CheckBox_Color.Checked = False
        End If
        ' Focus goes back to the layer list after every change, as it does in the other control
        ' handlers.
        ListView_Layer.Focus()
    End Sub

    Private Sub FormPS_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Button_Color.BackColor = DrawLineFill.Color
        ' -1 in these fields marks an empty selection, and the click handler tests for that value.
        Select_x2 = -1
        Select_x1 = -1
        Select_P(0).X = -1
        SelectLine.DashPattern = New Single() {2, 5, 2}
        ' A 1x1 placeholder is set so that the first preview, which disposes the current image
        ' while Image_Is_From_Layer is still False, never disposes Nothing.
        PictureBox_PS.Image = New Bitmap(1, 1)

        ' The form copies the topmost setting of FormNumber when it opens.
        Me.TopMost = FormNumber.TopMost
    End Sub

    ''' <summary>
    ''' Picks an opaque colour and applies the global transparency percentage as alpha. Nothing
    ''' happens while transparent mode is on.
    ''' </summary>
    Private Sub Button_Color_Click(sender As Object, e As EventArgs) Handles Button_Color.Click
        If CheckBox_T.Checked = False Then
            Dim Dia As New ColorDialog
            Dia.Color = DrawLineFill.Color
            If Dia.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' transparency_ is a percentage scaled to 0..255. For example, 60 gives 153, and
                ' 50 gives 127.5, which rounds to 128. Values above 100 are capped at 255.
                Dim g As Integer = transparency_ * 255 / 100
                If g > 255 Then g = 255
                DrawLineColor.Color = Color.FromArgb(g,
                    Dia.Color.R, Dia.Color.G, Dia.Color.B)
                ' The line and the fill share one colour. The button shows the colour picked in
                ' the dialog, without alpha, as a swatch.
                DrawLineFill.Color = DrawLineColor.Color
                Button_Color.BackColor = Dia.Color
            End If
        End If
        ListView_Layer.Focus()
    End Sub

    ''' <summary>
    ''' The colour-pick mode may only start from the idle state (DrawType 0) with a layer selected;
    ''' otherwise the box is forced back to unchecked.
    ''' </summary>
    Private Sub CheckBox_Color_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_Color.CheckedChanged
        If Not (DrawType = 0 And SelectLayerIndex <> -1) Then
            ' Setting Checked to False here raises this handler again, but the box is already
            ' unchecked then, so it exits without looping.
            CheckBox_Color.Checked = False
            Exit Sub
        End If
        If CheckBox_Color.Checked And Not CheckBox_T.Checked Then
            DrawType = 1
            ' The time at which mode 1 starts is recorded in TimeLong; when transparent mode is
            ' on, the box stays checked but DrawType is not changed.
            TimeLong = Environment.TickCount
        End If
        ListView_Layer.Focus()
    End Sub

    ''' <summary>
    ''' Handles only left clicks and acts on DrawType. Two-point tools store their first click in
    ''' Line_x/Line_y and finish on the second click. Three-point tools fill LinePoint(0..2) in
    ''' order and restart on a fourth click. For those tools LinePoint must already hold at least
    ''' three entries.
    ''' </summary>
    Private Sub PictureBox_PS_Click(sender As Object, e As EventArgs) Handles PictureBox_PS.Click
        If Not IsLeft Then Exit Sub
        Select Case DrawType
            Case 2, 26
                ' The first click stores one corner. The second click closes the selection,
                ' returns to idle and draws a dashed preview rectangle.
                If Select_x1 = -1 Then
                    Select_x1 = Mouse_x
                    Select_y1 = Mouse_y
                Else
                    Select_x2 = Mouse_x
                    Select_y2 = Mouse_y
                    DrawType = 0
                    Dim B1 As New Bitmap(bit0)
                    Dim G As Graphics = Graphics.FromImage(B1)
                    SetHQForGraph(G)

                    ' Min and Abs make the rectangle independent of click order. For example,
                    ' (300,200) then (100,50) gives a rectangle at (100,50) that is 200 by 150.
                    G.DrawRectangle(SelectLine, Math.Min(Select_x1, Select_x2), Math.Min(Select_y1, Select_y2),
                                    Math.Abs(Select_x2 - Select_x1), Math.Abs(Select_y2 - Select_y1))
                    G.Dispose()
                    ' The old image is disposed only when the form owns it; a bitmap that belongs
                    ' to a layer must stay alive.
                    If Not Image_Is_From_Layer Then
                        PictureBox_PS.Image.Dispose()
                    End If
                    PictureBox_PS.Image = B1
                    Image_Is_From_Layer = False
                End If
            Case 3
                ' The array grows by one and the click goes into the previous last slot, so one
                ' empty slot always stays at the end. For example, a length of 1 grows to 2, the
                ' point goes to index 0, and index 1 stays spare.
                Dim TLen As Integer = Select_P.Length
                ReDim Preserve Select_P(TLen)
                TLen -= 1
                Select_P(TLen).X = Mouse_x
                Select_P(TLen).Y = Mouse_y
            ' Modes 4, 5, 8 and 24 do nothing on a click.
            Case 4

            Case 5

            Case 6
                If Line_x = -1 Then
                    Line_x = Mouse_x
                    Line_y = Mouse_y
                Else
                    ' NewBitAddLayer receives G as Nothing and must return a Graphics in it,
                    ' because G is drawn on straight away.
                    Dim LayerTmp = Layer(SelectLayerIndex)
                    Dim G As Graphics = Nothing
                    NewBitAddLayer(LayerTmp, G)

                    With G
                        ' Canvas coordinates are made layer-local by subtracting the layer origin.
                        ' For example, a click at (300,200) on a layer at Left_x 100 and Top_y 50
                        ' draws at (200,150).
                        .DrawLine(DrawLineColor,
                                  Mouse_x - LayerTmp.Left_x, Mouse_y - LayerTmp.Top_y,
                                  Line_x - LayerTmp.Left_x, Line_y - LayerTmp.Top_y)
                        .Save()
                    End With
                    NewDraw()
                    ' Resetting to -1 makes the next click start a new line instead of chaining
                    ' from this one.
                    Line_x = -1
                End If
            ' Modes 7, 9 and 16 only collect points here, using the same grow-by-one trailing-slot
            ' pattern as mode 3.
            Case 7
                Dim TLen As Integer = LinePoint.Length
                ReDim Preserve LinePoint(TLen)
                TLen -= 1
                LinePoint(TLen).X = Mouse_x
                LinePoint(TLen).Y = Mouse_y
            Case 8

            Case 9
                Dim TLen As Integer = LinePoint.Length
                ReDim Preserve LinePoint(TLen)
                TLen -= 1
                LinePoint(TLen).X = Mouse_x
                LinePoint(TLen).Y = Mouse_y
            Case 10
                If Line_x = -1 Then
                    Line_x = Mouse_x
                    Line_y = Mouse_y
                Else
                    Dim LayerTmp = Layer(SelectLayerIndex)
                    Dim G As Graphics = Nothing
                    NewBitAddLayer(LayerTmp, G)

                    ' Unlike mode 6, this mode and the layer-drawing modes after it redraw the
                    ' canvas only when the edited layer is visible.
                    DrawTable(G, Line_x - LayerTmp.Left_x, Line_y - LayerTmp.Top_y,
                              Mouse_x - LayerTmp.Left_x, Mouse_y - LayerTmp.Top_y, DrawLineColor)
                    If LayerTmp.IsVisible Then NewDraw()
                    Line_x = -1
                End If

            Case 11
                If Line_x = -1 Then
                    Line_x = Mouse_x
                    Line_y = Mouse_y
                Else
                    Dim LayerTmp = Layer(SelectLayerIndex)
                    Dim G As Graphics = Nothing
                    NewBitAddLayer(LayerTmp, G)
                    DrawCircle(G, Line_x - LayerTmp.Left_x, Line_y - LayerTmp.Top_y,
                              Mouse_x - LayerTmp.Left_x, Mouse_y - LayerTmp.Top_y, DrawLineColor)
                    If LayerTmp.IsVisible Then NewDraw()
                    Line_x = -1
                End If
            Case 12
                If Line_x = -1 Then
                    Line_x = Mouse_x
                    Line_y = Mouse_y
                Else
                    Dim LayerTmp = Layer(SelectLayerIndex)
                    Dim G As Graphics = Nothing
                    NewBitAddLayer(LayerTmp, G)

                    ' The arrow uses the shared Arrow_Length and Arrow_Angle settings, with the
                    ' first click as the start point and the second click as the end point.
                    Draw_Arrow(G,
               Line_x - LayerTmp.Left_x,
               Line_y - LayerTmp.Top_y,
               Mouse_x - LayerTmp.Left_x,
               Mouse_y - LayerTmp.Top_y, Arrow_Length, Arrow_Angle, DrawLineColor, True)
                    If LayerTmp.IsVisible Then NewDraw()
                    Line_x = -1

                End If
            Case 13
                If Line_x = -1 Then
                    Line_x = Mouse_x
                    Line_y = Mouse_y
                Else
                    Dim LayerTmp = Layer(SelectLayerIndex)
                    Dim G As Graphics = Nothing
                    NewBitAddLayer(LayerTmp, G)
                    DrawDiamond(Line_x - LayerTmp.Left_x, Line_y - LayerTmp.Top_y,
                            Mouse_x - LayerTmp.Left_x, Mouse_y - LayerTmp.Top_y, G, DrawLineColor)
                    If LayerTmp.IsVisible Then NewDraw()
                    Line_x = -1
                End If
            Case 14
                If Line_x = -1 Then
                    Line_x = Mouse_x
                    Line_y = Mouse_y
                Else
                    Dim LayerTmp = Layer(SelectLayerIndex)
                    Dim G As Graphics = Nothing
                    NewBitAddLayer(LayerTmp, G)

                    ' DrawRecgent is given no pen argument, unlike the other shape calls in this
                    ' handler.
                    DrawRecgent(Line_x - LayerTmp.Left_x, Line_y - LayerTmp.Top_y,
                                Mouse_x - LayerTmp.Left_x, Mouse_y - LayerTmp.Top_y, G)
                    If LayerTmp.IsVisible Then NewDraw()
                    Line_x = -1
                End If
            Case 15
                ' The first pie click stores LinePoint(0).
                If LinePoint(0).X = -1 Then
                    LinePoint(0).X = Mouse_x
                    LinePoint(0).Y = Mouse_y
                ElseIf LinePoint(1).X = -1 Then
                    LinePoint(1).X = Mouse_x
                    LinePoint(1).Y = Mouse_y
                    ' The second click fixes Pie_Position from the offset to the first point and
                    ' resets Pie_N. For example, points (100,100) and (160,70) pass (60,-30).
                    Pie_Position = Get_Pie_Position(Mouse_x - LinePoint(0).X, Mouse_y - LinePoint(0).Y)
                    Pie_N = 0
                ElseIf LinePoint(2).X = -1 Then
                    LinePoint(2).X = Mouse_x
                    LinePoint(2).Y = Mouse_y
                    Dim LayerTmp = Layer(SelectLayerIndex)
                    Dim G As Graphics = Nothing
                    NewBitAddLayer(LayerTmp, G)
                    DrawPie(LinePoint(0).X - LayerTmp.Left_x,
                            LinePoint(0).Y - LayerTmp.Top_y,
                            LinePoint(1).X - LayerTmp.Left_x,
                            LinePoint(1).Y - LayerTmp.Top_y,
                            LinePoint(2).X - LayerTmp.Left_x,
                            LinePoint(2).Y - LayerTmp.Top_y, G, False)
                    If LayerTmp.IsVisible Then NewDraw()
                Else
                    LinePoint(0).X = Mouse_x
                    LinePoint(0).Y = Mouse_y
                    LinePoint(1).X = -1
                    LinePoint(2).X = -1
                End If
            Case 16
                Dim TLen As Integer = LinePoint.Length
                ReDim Preserve LinePoint(TLen)
                TLen -= 1
                LinePoint(TLen).X = Mouse_x
                LinePoint(TLen).Y = Mouse_y
            Case 17
                If Line_x = -1 Then
                    Line_x = Mouse_x
                    Line_y = Mouse_y
                Else
                    Dim LayerTmp = Layer(SelectLayerIndex)
                    Dim G As Graphics = Nothing
                    NewBitAddLayer(LayerTmp, G)

                    ' The bracket uses the shared KuoHao_r and KuoHao_r2 values between the two
                    ' clicked points.
                    DrawKuoHao(G, DrawLineColor, KuoHao_r, KuoHao_r2,
                Line_x - LayerTmp.Left_x, Line_y - LayerTmp.Top_y,
                Mouse_x - LayerTmp.Left_x, Mouse_y - LayerTmp.Top_y)

                    If LayerTmp.IsVisible Then NewDraw()
                    Line_x = -1
                End If
            Case 18
                If Line_x = -1 Then
                    Line_x = Mouse_x
                    Line_y = Mouse_y
                Else
                    Dim LayerTmp = Layer(SelectLayerIndex)
                    Dim G As Graphics = Nothing
                    NewBitAddLayer(LayerTmp, G)

                    ' The angle passed in comes from the shared PingXingSiBianXing_Angle setting
                    ' rather than from the clicks.
                    DrawPXSBX(Line_x - LayerTmp.Left_x, Line_y - LayerTmp.Top_y,
                              Mouse_x - LayerTmp.Left_x, Mouse_y - LayerTmp.Top_y,
                              PingXingSiBianXing_Angle, G, DrawLineColor)

                    If LayerTmp.IsVisible Then NewDraw()
                    Line_x = -1
                End If
            Case 19
                If Line_x = -1 Then
                    Line_x = Mouse_x
                    Line_y = Mouse_y
                Else
                    Dim LayerTmp = Layer(SelectLayerIndex)
                    Dim G As Graphics = Nothing
                    NewBitAddLayer(LayerTmp, G)

                    ' DJSBX_r is a shared setting passed alongside the two clicked corners.
                    DrawDJSBX(Line_x - LayerTmp.Left_x, Line_y - LayerTmp.Top_y,
                              Mouse_x - LayerTmp.Left_x, Mouse_y - LayerTmp.Top_y, DJSBX_r, G, DrawLineColor)

                    If LayerTmp.IsVisible Then NewDraw()
                    Line_x = -1
                End If
            ' Length measurement: the first click sets Line_x, the second marks LinePoint(0) as
            ' used and previews the length on a copy of bit0. A third click restarts with itself
            ' as the new start. No layer is changed.
            Case 20
                If Line_x = -1 Then
                    Line_x = Mouse_x
                    Line_y = Mouse_y
                ElseIf LinePoint(0).X = -1 Then
                    LinePoint(0).X = Mouse_x
                    LinePoint(0).Y = Mouse_y
                    Dim B1 As Bitmap
                    B1 = New Bitmap(bit0)
                    Dim G As Graphics
                    G = Graphics.FromImage(B1)
                    SetHQForGraph(G)

                    ' This call uses Mouse_x and Mouse_y directly; they equal the LinePoint(0)
                    ' values just stored.
                    Draw_Test_Length(Line_x, Line_y, Mouse_x, Mouse_y, G)
                    G.Dispose()
                    If Not Image_Is_From_Layer Then
                        PictureBox_PS.Image.Dispose()
                    End If
                    PictureBox_PS.Image = B1
                    Image_Is_From_Layer = False
                Else
                    Line_x = Mouse_x
                    Line_y = Mouse_y
                    LinePoint(0).X = -1
                End If
            ' Angle measurement collects three points and only previews the result on a copy of
            ' bit0; a fourth click restarts it.
            Case 21
                If LinePoint(0).X = -1 Then
                    LinePoint(0).X = Mouse_x
                    LinePoint(0).Y = Mouse_y
                ElseIf LinePoint(1).X = -1 Then
                    LinePoint(1).X = Mouse_x
                    LinePoint(1).Y = Mouse_y
                    Pie_Position = Get_Pie_Position(Mouse_x - LinePoint(0).X, Mouse_y - LinePoint(0).Y)
                    Pie_N = 0
                ElseIf LinePoint(2).X = -1 Then
                    LinePoint(2).X = Mouse_x
                    LinePoint(2).Y = Mouse_y
                    Dim B1 As Bitmap
                    B1 = New Bitmap(bit0)
                    Dim G As Graphics
                    G = Graphics.FromImage(B1)
                    SetHQForGraph(G)

                    Draw_Test_Angle(LinePoint(0).X, LinePoint(0).Y,
                                     LinePoint(1).X, LinePoint(1).Y,
                                     LinePoint(2).X, LinePoint(2).Y, G)
                    G.Dispose()
                    If Not Image_Is_From_Layer Then
                        PictureBox_PS.Image.Dispose()
                    End If
                    PictureBox_PS.Image = B1
                    Image_Is_From_Layer = False
                Else
                    LinePoint(0).X = Mouse_x
                    LinePoint(0).Y = Mouse_y
                    LinePoint(1).X = -1
                    LinePoint(2).X = -1
                End If

            ' Three-point circle preview: the second click shows the first segment, and the third
            ' shows the circle with the isShowCircle_ flag. Everything is drawn on bit0 copies, in
            ' canvas coordinates.
            Case 22

                If LinePoint(0).X = -1 Then
                    LinePoint(0).X = Mouse_x
                    LinePoint(0).Y = Mouse_y
                ElseIf LinePoint(1).X = -1 Then
                    LinePoint(1).X = Mouse_x
                    LinePoint(1).Y = Mouse_y
                    Dim B1 As Bitmap = New Bitmap(bit0)
                    Dim G As Graphics = Graphics.FromImage(B1)
                    SetHQForGraph(G)

                    ' The preview segment is drawn from the second point back to the first.
                    G.DrawLine(DrawLineColor, LinePoint(1), LinePoint(0))
                    G.Dispose()
                    If Not Image_Is_From_Layer Then
                        PictureBox_PS.Image.Dispose()
                    End If
                    PictureBox_PS.Image = B1
                    Image_Is_From_Layer = False
                ElseIf LinePoint(2).X = -1 Then
                    LinePoint(2).X = Mouse_x
                    LinePoint(2).Y = Mouse_y


                    Dim B1 As New Bitmap(bit0)
                    Dim G As Graphics = Graphics.FromImage(B1)
                    SetHQForGraph(G)

                    Draw_Test_Circle(LinePoint(0).X, LinePoint(0).Y,
                     LinePoint(1).X, LinePoint(1).Y,
                     LinePoint(2).X, LinePoint(2).Y, G, isShowCircle_, True, True)
                    G.Dispose()

                    If Not Image_Is_From_Layer Then
                        PictureBox_PS.Image.Dispose()
                    End If
                    PictureBox_PS.Image = B1
                    Image_Is_From_Layer = False
                Else
                    LinePoint(0).X = Mouse_x
                    LinePoint(0).Y = Mouse_y
                    LinePoint(1).X = -1
                    LinePoint(2).X = -1
                End If

            ' Same click sequence as mode 22, but the third click draws the result onto the
            ' selected layer, so the points are first converted to layer-local coordinates.
            Case 23
                If LinePoint(0).X = -1 Then
                    LinePoint(0).X = Mouse_x
                    LinePoint(0).Y = Mouse_y
                ElseIf LinePoint(1).X = -1 Then
                    LinePoint(1).X = Mouse_x
                    LinePoint(1).Y = Mouse_y
                    Dim B1 As Bitmap
                    B1 = New Bitmap(bit0)
                    Dim G As Graphics
                    G = Graphics.FromImage(B1)
                    SetHQForGraph(G)

                    G.DrawLine(DrawLineColor, LinePoint(1), LinePoint(0))
                    G.Dispose()
                    If Not Image_Is_From_Layer Then
                        PictureBox_PS.Image.Dispose()
                    End If
                    PictureBox_PS.Image = B1
                    Image_Is_From_Layer = False
                ElseIf LinePoint(2).X = -1 Then
                    LinePoint(2).X = Mouse_x
                    LinePoint(2).Y = Mouse_y
                    Dim LayerTmp = Layer(SelectLayerIndex)
                    Dim G As Graphics = Nothing
                    NewBitAddLayer(LayerTmp, G)

                    Draw_Test_Circle(LinePoint(0).X - LayerTmp.Left_x, LinePoint(0).Y - LayerTmp.Top_y,
                     LinePoint(1).X - LayerTmp.Left_x, LinePoint(1).Y - LayerTmp.Top_y,
                     LinePoint(2).X - LayerTmp.Left_x, LinePoint(2).Y - LayerTmp.Top_y, G, True, False, False)

                    If LayerTmp.IsVisible Then NewDraw()

                Else
                    LinePoint(0).X = Mouse_x
                    LinePoint(0).Y = Mouse_y
                    LinePoint(1).X = -1
                    LinePoint(2).X = -1
                End If
            Case 24

            ' Every click stamps one point mark of the shared type and size at the click position,
            ' with no click counting.
            Case 25
                Dim LayerTmp = Layer(SelectLayerIndex)
                Dim G As Graphics = Nothing
                NewBitAddLayer(LayerTmp, G)

                ' Line_Is_Fill decides whether the mark uses the fill object or the line pen.
                If Line_Is_Fill Then

                    DrawPoint25(G, drawPointType_, Mouse_x - LayerTmp.Left_x, Mouse_y - LayerTmp.Top_y, drawPointSize_, DrawLineFill)

                Else
                    DrawPoint25(G, drawPointType_, Mouse_x - LayerTmp.Left_x, Mouse_y - LayerTmp.Top_y, drawPointSize_, DrawLineColor)
                End If
                If LayerTmp.IsVisible Then NewDraw()
        End Select
        ListView_Layer.Focus()
    End Sub

End Class
