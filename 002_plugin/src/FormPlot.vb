' Draws one or more data series, each held as a pair of matrices in Matrix_x and Matrix_y, onto a
' bitmap shown in PictureBox_Plot. The chart is either Cartesian, with ticks, grid, legend and
' axis names, or polar, with rings and spokes. Load derives the data range when none is given,
' sizes and fills the per-series style arrays, builds one context-menu entry per series, computes
' tick values and labels through SetCoordinateObj, and then calls Plot. Plot rebuilds the whole
' image from the shared fields whenever it passes its size check, hands the result to
' ShowPlotImage, and records the plot area in PointMin and PointMax for the mouse handlers. Menu
' handlers change a field and call Plot again, while the mouse and key handlers provide a
' coordinate readout, a rectangle selection that opens a new FormPlot on the chosen range,
' Ctrl-drag moving and resizing from the picture box's edges. The per-series arrays are indexed by
' series number and must be at least as long as Matrix_x before Plot runs.
Imports TalteVio
Imports System.Math
Imports MathSwordDraw.ModuleFun
Imports System.Drawing.Drawing2D

''' <summary>
''' Callers fill at least Matrix_x and Matrix_y before showing the form, with the same number of
''' series and the same shape per series. Load supplies defaults for the range, names, colours,
''' fonts and styles that are left unset.
''' </summary>
Public Class FormPlot
    Private IsInPic As Boolean = False
    ''' <summary>
    ''' Set while Ctrl is held. Together with MouseLeftDown, it makes MouseMove drag the whole form
    ''' instead of doing the readout or the selection.
    ''' </summary>
    Private CtrlDown As Boolean = False
    ''' <summary>
    ''' Screen position of the cursor when the drag reference was taken. Melocation holds the form's
    ''' Left and Top at that same moment, and the form is placed at Melocation plus the cursor's
    ''' offset from MouseLocation.
    ''' </summary>
    Private MouseLocation As Point
    Private Melocation As Point
    Private MouseLeftDown As Boolean = False
    ''' <summary>
    ''' When False, Load ends by calling the polar toggle instead of Plot, which flips PolorCoor and
    ''' draws the chart in polar form.
    ''' </summary>
    Public IsPlotLine As Boolean
    ''' <summary>
    ''' Data range used for tick generation and for the selection check. If Max_X equals Min_x, or
    ''' Max_X is 0, when Load runs, all four values are recomputed from the data. For example, Min_x
    ''' = -5 with Max_X = 0 is replaced by the data's own range.
    ''' </summary>
    Public Max_Y As Double
    Public Max_X As Double
    Public Min_y As Double
    Public Min_x As Double
    ''' <summary>
    ''' One matrix per series; K1 is read as m rows by K1.Length \ m columns. Matrix_y(i) is indexed
    ''' with the same row and column as Matrix_x(i), so it needs the same shape.
    ''' </summary>
    Public Matrix_x(0) As Matrix
    Public Matrix_y(0) As Matrix
    Public PlotName(0) As String
    Public BackColorIn_Plot As Color
    Public BackColorOut_Plot As Color
    ''' <summary>
    ''' Per-series style arrays, all indexed by series number. pens draws the connecting line and
    ''' sets marker sizes, PointBrush fills markers, and pensFill outlines hollow ones.
    ''' </summary>
    Public PointBrush(0) As Brush
    ''' <summary>
    ''' Marker code per series, as drawn by Plot: 0 none, 1 circle, 2 square, 3 diamond, 4 to 7
    ''' triangles with the apex up, down, right and left, 8 plus, 9 diagonal cross, and 10 a circle
    ''' on every data point without thinning.
    ''' </summary>
    Public PointType(0) As Integer
    Public pens(0) As Pen
    Public pensFill(0) As Pen
    Public IsImplicitFunction As Boolean = False
    Public x_aisName As String
    Public y_aiName As String
    Public TitleName As String
    ''' <summary>
    ''' Tick labels, one per entry of x_Value and y_Value. SetCoordinateObj rebuilds each value and
    ''' label pair together, while the 刻度值 handlers replace only the label text.
    ''' </summary>
    Public xk(10) As String
    Public yk(10) As String
    ''' <summary>
    ''' y_Length is the pixel width of the widest y label, and CurveNameLength that of the widest
    ''' series name. Plot reserves the left margin and the legend column from them, so both must be
    ''' remeasured whenever labels or names change.
    ''' </summary>
    Dim y_Length, CurveNameLength As Integer
    ''' <summary>
    ''' Tick values in ascending order. The first and last entries are the ends of each axis, which
    ''' Plot maps to the edges of the plot area.
    ''' </summary>
    Public x_Value(10), y_Value(10) As Double
    ''' <summary>
    ''' Toggled by LineType_Click. When True and the series has fewer than 3000 points, Plot draws
    ''' straight segments between points; otherwise it draws a smoothed curve.
    ''' </summary>
    Public IsCourv(0) As Boolean
    ''' <summary>
    ''' Whether the series' connecting line and its legend sample line are drawn.
    ''' </summary>
    Public ShowLine(0) As Boolean
    ''' <summary>
    ''' True fills markers with PointBrush; False outlines them with pensFill.
    ''' </summary>
    Public FillColor(0) As Boolean
    Public IsGrids As Boolean
    Public ShowMouse As Boolean
    ''' <summary>
    ''' True draws the polar form: x values go to math_sin and math_cos as angles, and y values set
    ''' the distance from the centre.
    ''' </summary>
    Public PolorCoor As Boolean
    ''' <summary>
    ''' Set by Plot. PointMin holds the pixel left and bottom of the plot area and PointMax its
    ''' width and height; the readout and the selection use them to turn pixels back into data
    ''' values.
    ''' </summary>
    Private PointMin(1), PointMax(1) As Integer

    ''' <summary>
    ''' Screen position captured when the context menu opens, so the line-drawing items mark the
    ''' spot that was right-clicked rather than the spot where the menu item was clicked.
    ''' </summary>
    Private Mouse_Position As Point
    Private X_axis_Font, Y_axis_Font, TitleFont As Font

    ''' <summary>
    ''' Snapshot of the chart taken when a selection starts. The crosshair and the rectangle are
    ''' drawn on fresh copies of it, so earlier frames don't build up.
    ''' </summary>
    Private BitImage As Bitmap
    ''' <summary>
    ''' Corners of the selection rectangle. An X of -1 marks a corner not yet picked, and the
    ''' MouseMove crosshair and the Click handler act only while Point2.X is -1.
    ''' </summary>
    Private Point1, Point2 As Point
    ''' <summary>
    ''' When an IsDefault flag is False, Plot draws the horizontal axis at the data y value
    ''' Axis_X_Position and the vertical axis at the data x value Axis_Y_Position, instead of at the
    ''' first tick.
    ''' </summary>
    Public Axis_X_PositionIsDefault, Axis_Y_PositionIsDefault As Boolean
    Public Axis_X_Position, Axis_Y_Position As Double
    ''' <summary>
    ''' isInit_ stays False until Load finishes and is cleared during a resize redraw, so Resize
    ''' does nothing at those times. t_ is the TickCount of the last resize redraw.
    ''' </summary>
    Private isInit_ As Boolean = False
    Private t_ As Long
    ''' <summary>
    ''' The order of steps matters. Fonts and names must exist before they are measured, the style
    ''' arrays must be sized before the menus read ShowLine, and tick labels must exist before
    ''' y_Length is measured and Plot runs.
    ''' </summary>
    Private Sub FormPlot_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ContextMenuStrip1.Font = FormNumber.ContextMenuStrip11.Font
        Axis_X_PositionIsDefault = True
        Axis_Y_PositionIsDefault = True
        If IsImplicitFunction Then
            极坐标ToolStripMenuItem.Visible = False
            数据ToolStripMenuItem.Visible = False
        End If
        ' Unset fonts default to 12 points in the form's font family. The y-axis and title fields
        ' then refer to that same Font object until SetFont replaces one of them.
        If X_axis_Font Is Nothing Then
            X_axis_Font = New Font(Me.Font.FontFamily, 12)
        End If
        If Y_axis_Font Is Nothing Then
            Y_axis_Font = X_axis_Font
        End If
        If TitleFont Is Nothing Then
            TitleFont = X_axis_Font
        End If
        Dim ji, k, n, r, i As Integer
        If Max_X = Min_x OrElse Max_X = 0 Then
            i = Matrix_x.Length
            ' The range is seeded from the first element of series 0, so every comparison starts
            ' from a real data value rather than from zero.
            Max_X = Matrix_x(0).K1(0, 0)
            Max_Y = Matrix_y(0).K1(0, 0)
            Min_x = Max_X
            Min_y = Max_Y
            While i > 0
                i -= 1
                n = Matrix_x(i).m
                ' Column count minus one. A 3-by-4 K1 has Length 12, so with m = 3 this gives 12 \
                ' 3 - 1 = 3.
                k = (Matrix_x(i).K1.Length \ n) - 1
                n -= 1
                For ji = 0 To n
                    For r = 0 To k
                        ' ElseIf is enough because the seed is a real element, so a value above
                        ' the current maximum can't also be below the current minimum.
                        If Matrix_x(i).K1(ji, r) > Max_X Then
                            Max_X = Matrix_x(i).K1(ji, r)
                        ElseIf Matrix_x(i).K1(ji, r) < Min_x Then
                            Min_x = Matrix_x(i).K1(ji, r)
                        End If
                        If Matrix_y(i).K1(ji, r) > Max_Y Then
                            Max_Y = Matrix_y(i).K1(ji, r)
                        ElseIf Matrix_y(i).K1(ji, r) < Min_y Then
                            Min_y = Matrix_y(i).K1(ji, r)
                        End If
                    Next
                Next
            End While
        End If
        i = Matrix_x.Length
        ' ReDim without Preserve clears any names the caller supplied when the array was shorter
        ' than the series count, so those series get default names below.
        If PlotName.Length < Matrix_x.Length Then
            ReDim PlotName(Matrix_x.Length - 1)
        End If
        Dim g As Graphics
        Dim len As Integer
        ' Graphics of the picture box, used only to measure text widths; it is disposed after the
        ' y labels are measured.
        g = PictureBox_Plot.CreateGraphics
        While i > 0
            i -= 1
            ' Unnamed series get the prefix plus a number counted from the end. With 3 series,
            ' series 2 becomes number 1 and series 0 becomes number 3.
            If PlotName(i) = "" Then
                PlotName(i) = "曲线" & (Matrix_x.Length - i).ToString
            End If
            len = CInt(g.MeasureString(PlotName(i), Me.Font).Width)

            If len > CurveNameLength Then
                CurveNameLength = len
            End If
        End While


        ' Comparing a Color with Nothing tests for the default Color.Empty, so only unset
        ' backgrounds become white.
        If BackColorOut_Plot = Nothing Then
            BackColorOut_Plot = Color.White
        End If
        If BackColorIn_Plot = Nothing Then
            BackColorIn_Plot = Color.White
        End If
        ' The style arrays are reallocated to the series count only when pens(0) is unset. A
        ' caller that fills pens(0) must size all of these arrays itself, as the selection handler
        ' does for the new form.
        If pens(0) Is Nothing Then
            i = Matrix_x.Length - 1
            ReDim pens(i), pensFill(i), IsCourv(i), PointBrush(i), PointType(i), ShowLine(i), FillColor(i)
        End If
        Dim rd As New Random
        Dim g1, b As Integer
        i = 0
        ' Each series still lacking a pen gets a random colour, width 2, black markers and a
        ' default line choice. Series that already have a pen keep their styles.
        While i < pens.Length
            If pens(i) Is Nothing Then

                ' Random.Next treats its upper bound as exclusive, so each colour channel falls in
                ' the range 0 to 254.
                r = rd.Next(0, 255)
                g1 = rd.Next(0, 255)
                b = rd.Next(0, 255)

                pens(i) = New Pen(Color.FromArgb(r, g1, b))
                pens(i).Width = 2
                pensFill(i) = System.Drawing.Pens.Black
                PointBrush(i) = Brushes.Black
                ' More than 8192 elements turns the line off and selects marker code 10, so large
                ' data sets start as plain circles on every point.
                If Matrix_x(i).K1.Length > 8192 Then
                    ShowLine(i) = False
                    PointType(i) = 10
                Else
                    ShowLine(i) = True
                End If
            End If
            ' Each series gets a top-level menu item whose text is its name. GetIndex later finds
            ' the series by matching that text from menu position 8 onward, so the items must be
            ' appended in series order.
            Dim mi, mi1 As ToolStripMenuItem
            mi = New ToolStripMenuItem()
            mi.Text = PlotName(i)

            ContextMenuStrip1.Items.Insert(ContextMenuStrip1.Items.Count, mi)
            ' These four handlers receive a direct child of the series item and reach it through
            ' OwnerItem. The marker and line-style items sit one level deeper and use
            ' OwnerItem.OwnerItem.
            AddHandler mi.DropDownItems.Add("颜色").Click, AddressOf Color_Click
            AddHandler mi.DropDownItems.Add("名称").Click, AddressOf Name_Click
            AddHandler mi.DropDownItems.Add("线宽").Click, AddressOf LineWidth_Click
            AddHandler mi.DropDownItems.Add("折线").Click, AddressOf LineType_Click
            Dim mi3 As ToolStripMenuItem = mi.DropDownItems.Add("据点")
            mi1 = mi3.DropDownItems.Add("颜色")
            AddHandler mi1.Click, AddressOf PointColor_Click
            mi1 = mi3.DropDownItems.Add("填充")
            AddHandler mi1.Click, AddressOf PointFill_Click
            ' A disabled item marks the current choice. The no-marker item starts disabled when a
            ' line is shown, and the all-points item starts disabled when the series begins as
            ' circles only.
            mi1 = mi3.DropDownItems.Add("无")
            If ShowLine(i) Then mi1.Enabled = False
            AddHandler mi1.Click, AddressOf LinePoint_Click
            mi1 = mi3.DropDownItems.Add("圆")
            AddHandler mi1.Click, AddressOf LinePoint_Click
            mi1 = mi3.DropDownItems.Add("加号")
            AddHandler mi1.Click, AddressOf LinePoint_Click
            mi1 = mi3.DropDownItems.Add("乘号")
            AddHandler mi1.Click, AddressOf LinePoint_Click
            mi1 = mi3.DropDownItems.Add("方形")
            AddHandler mi1.Click, AddressOf LinePoint_Click
            mi1 = mi3.DropDownItems.Add("菱形")
            AddHandler mi1.Click, AddressOf LinePoint_Click
            mi1 = mi3.DropDownItems.Add("三角形(上)")
            AddHandler mi1.Click, AddressOf LinePoint_Click
            mi1 = mi3.DropDownItems.Add("三角形(下)")
            AddHandler mi1.Click, AddressOf LinePoint_Click
            mi1 = mi3.DropDownItems.Add("三角形(右)")
            AddHandler mi1.Click, AddressOf LinePoint_Click
            mi1 = mi3.DropDownItems.Add("三角形(左)")
            AddHandler mi1.Click, AddressOf LinePoint_Click
            mi1 = mi3.DropDownItems.Add("原始数据")
            mi1.ToolTipText = "本功能将把真实数据所在值用圆点表示出来.当数据很密的时候,注意和【圆】的区别."
            AddHandler mi1.Click, AddressOf LinePoint_Click
            If ShowLine(i) = False Then mi1.Enabled = False
            ' Line-style submenu, marked the same way. The no-line item is disabled for
            ' circle-only series, and the solid item is disabled when a line is shown, matching
            ' the new solid pen.
            Dim mi2 As ToolStripMenuItem = mi.DropDownItems.Add("线形")
            mi1 = mi2.DropDownItems.Add("无")
            AddHandler mi1.Click, AddressOf LineShap_Click
            If ShowLine(i) = False Then mi1.Enabled = False
            mi1 = mi2.DropDownItems.Add("点")
            AddHandler mi1.Click, AddressOf LineShap_Click
            mi1 = mi2.DropDownItems.Add("实线")
            If ShowLine(i) Then mi1.Enabled = False
            AddHandler mi1.Click, AddressOf LineShap_Click
            mi1 = mi2.DropDownItems.Add("线段")
            AddHandler mi1.Click, AddressOf LineShap_Click
            mi1 = mi2.DropDownItems.Add("线段点")
            AddHandler mi1.Click, AddressOf LineShap_Click
            mi1 = mi2.DropDownItems.Add("自定义")
            AddHandler mi1.Click, AddressOf LineShap_Click
            i += 1
        End While
        ' Default axis names apply when the caller left them empty or Nothing, since VB treats
        ' Nothing as equal to an empty string.
        If x_aisName = "" Then x_aisName = "x"
        If y_aiName = "" Then y_aiName = "y"
        ' The initial step is a quarter of the range, replaced by its rounded integer when that
        ' integer is non-zero and 15 of them exceed the range. For 0 to 10, 2.5 rounds to 2 by
        ' banker's rounding and 30 > 10, so the step is 2. For 0 to 1, 0.25 rounds to 0 and stays
        ' 0.25.
        Dim xs As Double = (Max_X - Min_x) / 4
        Dim j As Int32
        If xs < 1000000 Then
            j = CInt(xs)
            If j <> 0 AndAlso j * 15 > Max_X - Min_x Then
                xs = j
            End If
        End If
        ' Fills x_Value and xk. With this step the range spans fewer than 15 steps, well under the
        ' 30-step limit, so the call does not reject it.
        SetCoordinateObj(Max_X, Min_x, x_Value, xk, xs)
        Dim y_Value_ As Double = (Max_Y - Min_y) / 4
        If y_Value_ < 1000000 Then
            j = CInt(y_Value_)
            If j <> 0 AndAlso j * 15 > Max_Y - Min_y Then
                y_Value_ = j
            End If
        End If
        If IsPlotLine Then
            SetCoordinateObj(Max_Y, Min_y, y_Value, yk, y_Value_)
        Else
            SetCoordinateObj(Max_Y, Min_y, y_Value, yk, y_Value_)

        End If

        ' y_Length is measured only after the labels exist, because Plot uses it for the left
        ' margin.
        y_Length = 0
        For Each s In yk
            j = CInt(g.MeasureString(s, Me.Font).Width)

            If j > y_Length Then
                y_Length = j
            End If
        Next
        g.Dispose()
        ' The readout starts off, with its label hidden.
        ShowMouse = False
        Label_showpoint.Hide()
        If PolorCoor Then
            ToolStripMenuItem3.Visible = False
        End If
        IsGrids = True
        ' With IsPlotLine False, the polar toggle flips PolorCoor, so a caller wanting the polar
        ' view leaves PolorCoor False. The toggle also calls Plot.
        If IsPlotLine Then
            Plot()
        Else
            极坐标ToolStripMenuItem_Click(Nothing, Nothing)
        End If

        ' Follows FormNumber's TopMost setting.
        Me.TopMost = FormNumber.TopMost
        Me.TopLevel = True
        ' Only from this point may Resize redraw, since the tick arrays and styles are now ready.
        isInit_ = True
    End Sub

    ''' <summary>
    ''' Maps the clicked marker item's text to a PointType code for the series two menu levels up.
    ''' Any text not listed, such as the no-marker item, gives 0.
    ''' </summary>
    Private Sub LinePoint_Click(sender As Object, e As EventArgs)
        Dim m As ToolStripMenuItem = sender.OwnerItem.OwnerItem
        Dim i As Int32 = GetIndex(m)
        ' All sibling items are re-enabled here and the clicked one is disabled below, so the
        ' disabled item shows the current marker.
        For Each m In sender.OwnerItem.DropDownItems
            m.Enabled = True
        Next
        If sender.text = "圆" Then
            PointType(i) = 1
        ElseIf sender.text = "方形" Then
            PointType(i) = 2
        ElseIf sender.text = "菱形" Then
            PointType(i) = 3
        ElseIf sender.text = "三角形(上)" Then
            PointType(i) = 4
        ElseIf sender.text = "三角形(下)" Then
            PointType(i) = 5
        ElseIf sender.text = "三角形(右)" Then
            PointType(i) = 6
        ElseIf sender.text = "三角形(左)" Then
            PointType(i) = 7
        ElseIf sender.text = "加号" Then
            PointType(i) = 8
        ElseIf sender.text = "乘号" Then
            PointType(i) = 9
        ElseIf sender.text = "原始数据" Then
            PointType(i) = 10
        Else
            PointType(i) = 0
        End If
        sender.Enabled = False
        Plot()

    End Sub

    ''' <summary>
    ''' Builds ascending tick values and their labels for the range Min to Max with the given step,
    ''' replacing both ByRef arrays. It returns False, leaving both arrays unchanged, when the range
    ''' needs more than 30 steps or StartValue lies above Min. A StartValue of 0 means automatic
    ''' placement: one tick when Max equals Min, ticks on multiples of the step when the range
    ''' reaches within one step of zero, and otherwise ticks stepping out from the rounded midpoint.
    ''' A step of 0 is rejected whenever Max is above Min.
    ''' </summary>
    Public Function SetCoordinateObj(Max As Double, Min As Double, ByRef Value() As Double, ByRef xyk() As String, StepValue As Double, Optional StartValue As Double = 0) As Boolean
        StepValue = Abs(StepValue)
        Dim se As Double
        Dim s1, i, ji As Integer
        i = 0
        If StartValue = 0 Then
            If Max = Min Then
                ReDim Value(0)
                i = 0
                Value(0) = Max
            Else
                ' The limit is 30 steps: a range of 100 with step 3 needs more than 90 and is
                ' rejected.
                If (Max - Min) > StepValue * 30 Then
                    Return False
                Else
                    ' Zero lies within one step of the range, so ticks are whole multiples of the
                    ' step, from at or below Min up to at or above Max. For Min -3, Max 10 and
                    ' step 4, i counts 3 steps up and 1 down, giving -4, 0, 4, 8, 12.
                    If Max + StepValue >= 0 AndAlso Min - StepValue <= 0 Then
                        se = 0

                        While se < Max
                            se += StepValue
                            i += 1
                        End While
                        se = 0
                        s1 = 0

                        ' s1 counts the ticks below zero; it becomes the index where zero is
                        ' stored.
                        While se > Min
                            se -= StepValue
                            s1 += 1
                            i += 1
                        End While
                        ReDim Value(i)

                        ji = s1
                        se = 0
                        ' Fills indices s1-1 down to 0 with -step, -2*step and so on.
                        While se > Min
                            ji -= 1
                            se -= StepValue
                            Value(ji) = se
                        End While
                        se = 0
                        For ji = s1 To i
                            Value(ji) = se
                            se += StepValue
                        Next
                    Else
                        Dim iv As Double
                        ' CLng rounds the midpoint half to even. For Min 10, Max 20 and step 3, iv
                        ' is 15; two steps down reach 9 and two steps up reach 21, giving 9, 12,
                        ' 15, 18, 21.
                        iv = CLng((Max + Min) / 2)
                        If Min - StepValue <= iv Then
                            se = iv
                            While se > Min
                                se -= StepValue
                                i += 1
                                s1 += 1
                            End While
                            se = iv
                            While se < Max
                                se += StepValue
                                i += 1
                            End While
                            ReDim Value(i)

                            ji = s1
                            se = iv
                            ' Counts ji down from s1, so the values below iv fill the lower
                            ' indices in ascending order.
                            While ji > 0
                                ji -= 1
                                se -= StepValue
                                Value(ji) = se
                            End While
                            se = iv
                            For ji = s1 To i
                                Value(ji) = se
                                se += StepValue
                            Next
                        Else
                            ' Fallback: the first tick sits half a step below Min, and ticks rise
                            ' until one reaches Max.
                            iv = Min - StepValue / 2
                            se = iv
                            While se < Max
                                se += StepValue
                                i += 1
                            End While
                            ReDim Value(i)
                            se = iv
                            For ji = 0 To i
                                Value(ji) = se
                                se += StepValue
                            Next
                        End If
                    End If
                End If
            End If
        Else
            ' With an explicit start, the first tick is StartValue itself and ticks rise until one
            ' reaches Max. A start above Min, or more than 30 steps up to Max, is rejected. For
            ' start 0.5, step 1 and Max 3.2, the ticks are 0.5, 1.5, 2.5, 3.5.
            If Min < StartValue Then Return False
            If Max - StartValue > StepValue * 30 Then Return False
            se = StartValue
            While se < Max
                se += StepValue
                i += 1
            End While
            ReDim Value(i)
            se = StartValue
            For ji = 0 To i
                Value(ji) = se
                se += StepValue
            Next
        End If

        ' Labels are rebuilt to the same length as Value, one per tick, through
        ' FormNumber.GetPlotXY.
        ReDim xyk(i)
        While i >= 0
            xyk(i) = FormNumber.GetPlotXY(Value(i))
            i -= 1
        End While
        Return True
    End Function

    ''' <summary>
    ''' Toggles filled markers for the series two levels up and swaps the item's text between its
    ''' two captions. No redraw is needed while the series has no marker.
    ''' </summary>
    Private Sub PointFill_Click(sender As Object, e As EventArgs)
        Dim m As ToolStripMenuItem = sender.OwnerItem.OwnerItem
        Dim i As Int32 = GetIndex(m)
        FillColor(i) = Not FillColor(i)
        If FillColor(i) Then
            sender.Text = "中空"
        Else
            sender.Text = "填充"
        End If
        If PointType(i) = 0 Then Exit Sub
        Plot()
    End Sub

    ''' <summary>
    ''' The outline pen is built from the new brush, so hollow and filled markers share the chosen
    ''' colour. Cancelling the dialog changes nothing.
    ''' </summary>
    Private Sub PointColor_Click(sender As Object, e As EventArgs)
        Dim m As ToolStripMenuItem = sender.OwnerItem.OwnerItem
        Dim i As Int32 = GetIndex(m)
        Dim fr As New ColorDialog
        If fr.ShowDialog = DialogResult.OK Then
            PointBrush(i) = New SolidBrush(fr.Color)
            pensFill(i) = New Pen(PointBrush(i))
            If PointType(i) = 0 Then Exit Sub
            Plot()
        End If

    End Sub

    ''' <summary>
    ''' Applies the clicked line style to the series two levels up. GDI+ treats dash entries as
    ''' multiples of the pen width, so a wider pen stretches the pattern. TopMost is dropped while
    ''' an input box may be shown and is restored on every exit path.
    ''' </summary>
    Private Sub LineShap_Click(sender As Object, e As EventArgs)
        Dim m As ToolStripMenuItem = sender.OwnerItem.OwnerItem
        Dim wasTopMost As Boolean = Me.TopMost
        Me.TopMost = False
        Dim i As Int32 = GetIndex(m)
        ' The no-line choice hides the line but keeps the pen's current dash pattern for when a
        ' line is chosen again.
        If sender.text = "无" Then
            ShowLine(i) = False
        Else
            If sender.text = "实线" Then
                pens(i).DashStyle = DashStyle.Solid
            ElseIf sender.text = "自定义" Then
                Dim f As String = "请在文本框里输入2n个正整数[1-30],相邻数据以逗号分隔,其中奇数项代表短划线长度（像素），偶数项代表空白区域长度(像素)"
                Dim ft As String = "自定义线形"
                ' Input is a comma-separated list. Spaces are removed first, and empty input
                ' cancels with no change.
                Dim s As String = InputBoxStr(f, ft, "", Me.Font)

                Try
                    s = s.Replace(" ", "")
                    If s = "" Then
                        Me.TopMost = wasTopMost
                        Exit Sub
                    End If
                    Dim st() As String = s.Split(",")
                    Dim ji As Integer
                    ' An odd count such as 5,5,1 is refused, since dash and gap lengths come in
                    ' pairs.
                    If st.Length Mod 2 <> 0 Then
                        MessageBox.Show("数据个数不是偶数个")
                        Me.TopMost = wasTopMost
                        Exit Sub
                    End If

                    ji = st.Length - 1
                    Dim a() As Single
                    ReDim a(ji)
                    While ji >= 0
                        ' CInt rounds each entry, so 2.6 becomes 3 before the 1 to 30 check. Text
                        ' that isn't a number throws, and the Catch below reports it.
                        a(ji) = CInt(st(ji))
                        If a(ji) < 1.0F Or a(ji) > 30.0F Then
                            MessageBox.Show("数据范围有误")
                            Me.TopMost = wasTopMost
                            Exit Sub
                        End If
                        ji -= 1
                    End While
                    pens(i).DashStyle = DashStyle.Custom
                    pens(i).DashPattern = a

                Catch ex As Exception
                    MessageBox.Show("数据有误")
                    Me.TopMost = wasTopMost
                    Exit Sub
                End Try

            Else
                ' Built-in patterns, given as dash and gap pairs.
                pens(i).DashStyle = DashStyle.Custom
                If sender.text = "点" Then
                    pens(i).DashPattern = {1, 2}
                ElseIf sender.text = "线段" Then
                    pens(i).DashPattern = {5, 5}
                ElseIf sender.text = "线段点" Then
                    pens(i).DashPattern = {5, 5, 1, 5}
                End If
            End If
            ' Any style other than the no-line item turns the line on.
            ShowLine(i) = True
        End If
        For Each m In sender.OwnerItem.DropDownItems
            m.Enabled = True
        Next
        ' The custom item stays enabled, so a new pattern can be entered again.
        If sender.text <> "自定义" Then
            sender.Enabled = False
        End If
        Plot()
        Me.TopMost = wasTopMost
    End Sub
    ''' <summary>
    ''' Redraws the whole chart into a new bitmap. The legend comes first, then each series is drawn
    ''' into a plot-area bitmap (or straight onto the chart in polar mode), then the axes, ticks,
    ''' labels, grid and the rotated y name. Nothing is drawn while the picture box is under 100
    ''' pixels in either direction. Series arrays are read at the series index, so they must be as
    ''' long as Matrix_x and PlotName.
    ''' </summary>
    Private Sub Plot()
        If PictureBox_Plot.Width < 100 Or PictureBox_Plot.Height < 100 Then Exit Sub
        Dim p(0) As Point
        Dim p1(3), p2(2) As Point
        Dim cb As New Bitmap(PictureBox_Plot.Width, PictureBox_Plot.Height)
        Dim g As Graphics = Graphics.FromImage(cb)
        Dim sf As New StringFormat
        g.Clear(BackColorOut_Plot)
        g.SmoothingMode = SmoothingMode.HighQuality
        SetHQForGraph(g)

        Dim j, k, i, ji, l, m, iii, n, a, b As Int32
        ' The legend walks PlotName. l is the legend column's left edge and iii is the row's y
        ' position, starting at 30 and moving down 18 pixels per series.
        i = PlotName.Length - 1

        l = PictureBox_Plot.Width - CurveNameLength - 40
        iii = 30
        ' The upper bound is evaluated once, before i becomes the counter, so the loop runs from 0
        ' to PlotName.Length - 1.
        For i = 0 To i
            If ShowLine(i) Then
                g.DrawLine(pens(i), l, iii, l + 30, iii)
            End If
            If PointType(i) = 1 Or PointType(i) = 10 Then
                If FillColor(i) Then
                    ' Legend markers are centred on the middle of the 30-pixel sample line, at l +
                    ' 15. The circle is 5 + pen width across, so width 2 gives 7 pixels, offset by
                    ' 3.
                    g.FillEllipse(PointBrush(i), l + 15 - (5 + pens(i).Width) \ 2, iii - (5 + pens(i).Width) \ 2, 5 + pens(i).Width, 5 + pens(i).Width)
                Else
                    g.DrawEllipse(pensFill(i), l + 15 - (5 + pens(i).Width) \ 2, iii - (5 + pens(i).Width) \ 2, 5 + pens(i).Width, 5 + pens(i).Width)
                End If
            ElseIf PointType(i) = 2 Then
                If FillColor(i) Then
                    g.FillRectangle(PointBrush(i), l + 15 - (5 + pens(i).Width) \ 2, iii - (5 + pens(i).Width) \ 2, 5 + pens(i).Width, 5 + pens(i).Width)
                Else
                    g.DrawRectangle(pensFill(i), l + 15 - (5 + pens(i).Width) \ 2, iii - (5 + pens(i).Width) \ 2, 5 + pens(i).Width, 5 + pens(i).Width)
                End If
            ElseIf PointType(i) = 3 Then
                ' Diamond with half-size (8 + width) \ 2, built from left, bottom, right and top
                ' points around the sample's centre.
                p1(0).X = l + 15 - (8 + pens(i).Width) \ 2
                p1(0).Y = iii
                p1(1).X = l + 15
                p1(1).Y = iii + (8 + pens(i).Width) \ 2
                p1(2).X = p1(1).X + p1(1).X - p1(0).X
                p1(2).Y = iii
                p1(3).X = p1(1).X
                p1(3).Y = iii + iii - p1(1).Y

                If FillColor(i) Then
                    g.FillPolygon(PointBrush(i), p1)
                Else
                    g.DrawPolygon(pensFill(i), p1)
                End If
            ElseIf PointType(i) = 4 Then
                ' Triangle markers use the same half-size; the four variants differ only in which
                ' side holds the single apex.
                p2(0).X = l + 15 - (8 + pens(i).Width) \ 2
                p2(0).Y = iii + (8 + pens(i).Width) \ 2
                p2(1).X = l + 15 + (8 + pens(i).Width) \ 2
                p2(1).Y = p2(0).Y
                p2(2).X = l + 15
                p2(2).Y = iii - (8 + pens(i).Width) \ 2

                If FillColor(i) Then
                    g.FillPolygon(PointBrush(i), p2)
                Else
                    g.DrawPolygon(pensFill(i), p2)
                End If
            ElseIf PointType(i) = 5 Then
                p2(0).X = l + 15 - (8 + pens(i).Width) \ 2
                p2(0).Y = iii - (8 + pens(i).Width) \ 2
                p2(1).X = l + 15 + (8 + pens(i).Width) \ 2
                p2(1).Y = p2(0).Y
                p2(2).X = l + 15
                p2(2).Y = iii + (8 + pens(i).Width) \ 2

                If FillColor(i) Then
                    g.FillPolygon(PointBrush(i), p2)
                Else
                    g.DrawPolygon(pensFill(i), p2)
                End If
            ElseIf PointType(i) = 6 Then
                p2(0).X = l + 15 - (8 + pens(i).Width) \ 2
                p2(0).Y = iii - (8 + pens(i).Width) \ 2
                p2(1).X = p2(0).X
                p2(1).Y = iii + (8 + pens(i).Width) \ 2
                p2(2).X = l + 15 + (8 + pens(i).Width) \ 2
                p2(2).Y = iii
                If FillColor(i) Then
                    g.FillPolygon(PointBrush(i), p2)
                Else
                    g.DrawPolygon(pensFill(i), p2)
                End If
            ElseIf PointType(i) = 7 Then
                p2(0).X = l + 15 - (8 + pens(i).Width) \ 2
                p2(0).Y = iii
                p2(1).X = l + 15 + (8 + pens(i).Width) \ 2
                p2(1).Y = iii + (8 + pens(i).Width) \ 2
                p2(2).X = p2(1).X
                p2(2).Y = iii - (8 + pens(i).Width) \ 2
                If FillColor(i) Then
                    g.FillPolygon(PointBrush(i), p2)
                Else
                    g.DrawPolygon(pensFill(i), p2)
                End If

            ElseIf PointType(i) = 8 Then
                ' Plus and cross markers draw two strokes with a temporary pen made from the
                ' marker brush, with arms of width + 2 pixels; the pen is disposed when done.
                Dim pp As Pen = New Pen(PointBrush(i), pens(i).Width)
                p2(0).X = l + 15 - (pens(i).Width + 2)
                p2(1).X = l + 15 + (pens(i).Width + 2)

                p2(0).Y = iii
                p2(1).Y = iii

                g.DrawLine(pp, p2(0), p2(1))

                p2(0).X = l + 15
                p2(1).X = l + 15

                p2(0).Y = iii - (pens(i).Width + 2)
                p2(1).Y = iii + (pens(i).Width + 2)

                g.DrawLine(pp, p2(0), p2(1))
                pp.Dispose()
            ElseIf PointType(i) = 9 Then
                Dim pp As Pen = New Pen(PointBrush(i), pens(i).Width)
                p2(0).X = l + 15 - (pens(i).Width + 2)
                p2(1).X = l + 15 + (pens(i).Width + 2)

                p2(0).Y = iii + (pens(i).Width + 2)
                p2(1).Y = iii - (pens(i).Width + 2)
                g.DrawLine(pp, p2(0), p2(1))
                p2(0).Y = p2(1).Y
                p2(1).Y = iii + (pens(i).Width + 2)
                g.DrawLine(pp, p2(0), p2(1))
                pp.Dispose()

            End If
            ' The name sits 2 pixels right of the sample line and is raised 6 pixels to centre it
            ' on the row.
            g.DrawString(PlotName(i), Me.Font, Brushes.Black, l + 32, iii - 6)
            iii += 18
        Next

        ' Layout: m is the left margin (y name height, widest y label and padding), n is the
        ' bottom of the plot area, j its height and k its width. For an 800 by 600 box with
        ' 20-pixel name heights, y_Length 30 and CurveNameLength 40, this gives m = 80, n = 535, j
        ' = 495 and k = 630.
        m = CInt(5 + g.MeasureString("y", Y_axis_Font).Height + 5 + y_Length + 20)
        n = CInt(PictureBox_Plot.Height - g.MeasureString("x", X_axis_Font).Height - 5 - 40)
        j = CInt(n - 20 - g.MeasureString("x", TitleFont).Height)
        k = PictureBox_Plot.Width - 50 - CurveNameLength - m
        ' The plot-area bitmap. A zero or negative k or j, as with a very long series name in a
        ' narrow window, makes the Bitmap constructor throw.
        Dim cb1 As New Bitmap(k, j)
        Dim g1 As Graphics = Graphics.FromImage(cb1)
        SetHQForGraph(g1)
        g1.Clear(BackColorIn_Plot)
        ' secx1 and secy1 start as the tick spans and become pixels per data unit: ticks 0 to 10
        ' across k = 630 give 63.
        Dim secx1 As Double = x_Value(xk.Length - 1) - x_Value(0)
        Dim secy1 As Double = y_Value(yk.Length - 1) - y_Value(0)
        Dim ii As Int32
        ii = Matrix_x.Length
        ' Polar layout: the radius j is half of the smaller of k + 100 and j, and m and n move to
        ' the circle's centre; secy1 then maps the y tick span to that radius. With the sizes
        ' above, k becomes 730, so the radius is 495 / 2 rounded to 248, centred at (328, 287).
        If PolorCoor Then
            k += 100

            If k < j Then
                j = CInt(k / 2)
                secy1 = j / secy1
            Else
                j = CInt(j / 2)
                secy1 = j / secy1
            End If
            m += j
            n -= j
        Else
            secx1 = k / secx1
            secy1 = j / secy1
        End If
        ' Series are drawn from last to first, so series 0 ends up on top.
        While ii > 0
            ii -= 1
            ' i becomes the row count minus one and b the column count minus one. p holds one
            ' point per element in row order, with l as the fill index.
            i = Matrix_x(ii).m
            b = Matrix_x(ii).K1.Length \ i - 1
            i -= 1
            l = Matrix_x(ii).K1.Length - 1
            ReDim p(l)
            l = 0
            Dim data, angle As Double
            If PolorCoor Then
                For i = 0 To i
                    For ji = 0 To b
                        ' The distance from the centre is the y value's offset above the first y
                        ' tick times the scale. x is the angle: its sine gives the horizontal
                        ' offset and its cosine the vertical one.
                        data = (Matrix_y(ii).K1(i, ji) - y_Value(0)) * secy1
                        angle = Matrix_x(ii).K1(i, ji)
                        p(l).X = CInt(m + (data * math_sin(angle)))
                        p(l).Y = CInt(n + (data * math_cos(angle)))

                        l += 1
                    Next
                Next
                ' In polar mode the plot-area graphics is dropped and drawing goes straight onto
                ' the chart. After the first series g1 already is g, and the check keeps g from
                ' being disposed.
                If g1 IsNot g Then g1.Dispose()
                g1 = g
            Else
                For i = 0 To i
                    For ji = 0 To b
                        ' Cartesian mapping into cb1: x is its offset from the first tick times
                        ' the scale, and y is flipped by subtracting from j so larger values sit
                        ' higher. With a first tick of 0 and 63 pixels per unit, x = 5 lands at
                        ' 315. Points beyond the tick range fall outside the bitmap and are
                        ' clipped.
                        p(l).X = CInt((Matrix_x(ii).K1(i, ji) - x_Value(0)) * secx1)
                        p(l).Y = CInt(j - ((Matrix_y(ii).K1(i, ji) - y_Value(0)) * secy1))

                        l += 1
                    Next
                Next
            End If

            If ShowLine(ii) Then
                If IsImplicitFunction Then
                    ' Implicit-function points come as segment pairs 0-1, 2-3 and so on. With 5
                    ' points, ji takes 0 and 2, and the fifth point is not joined.
                    i = p.Length - 2
                    For ji = 0 To i Step 2
                        g1.DrawLine(pens(ii), p(ji), p(ji + 1))
                    Next
                Else
                    ' Straight segments are drawn only when IsCourv is set and there are fewer
                    ' than 3000 points; otherwise a smoothed curve passes through all points.
                    If IsCourv(ii) And p.Length < 3000 Then
                        g1.DrawLines(pens(ii), p)
                    Else
                        g1.DrawCurve(pens(ii), p)
                    End If
                End If
            End If

            ' Markers are thinned: walking p from the last point down, a marker is drawn only when
            ' its city-block distance from the last drawn marker exceeds pen width + 16. With
            ' width 2 the threshold is 18, so points 10 pixels apart get a marker on every second
            ' point. timep starts at (-128, 0), so the first point normally qualifies.
            If PointType(ii) <> 0 Then
                Dim timep As Point
                Dim secp As Int32
                timep.X = -128
                timep.Y = 0
                secp = CInt(pens(ii).Width + 16)
                If PointType(ii) = 1 Then
                    a = 5 + pens(ii).Width
                    ' b is the half-size used to centre the a-by-a shape on the point.
                    b = a \ 2
                    If FillColor(ii) Then
                        While l > 0
                            l -= 1
                            If Abs(p(l).X - timep.X) + Abs(p(l).Y - timep.Y) > secp Then
                                g1.FillEllipse(PointBrush(ii), p(l).X - b, p(l).Y - b, a, a)
                                timep.X = p(l).X
                                timep.Y = p(l).Y
                            End If
                        End While
                    Else
                        While l > 0
                            l -= 1
                            If Abs(p(l).X - timep.X) + Abs(p(l).Y - timep.Y) > secp Then
                                g1.DrawEllipse(pensFill(ii), p(l).X - b, p(l).Y - b, a, a)
                                timep.X = p(l).X
                                timep.Y = p(l).Y
                            End If
                        End While
                    End If
                ElseIf PointType(ii) = 2 Then
                    a = 5 + pens(ii).Width
                    b = a \ 2
                    If FillColor(ii) Then
                        While l > 0
                            l -= 1
                            If Abs(p(l).X - timep.X) + Abs(p(l).Y - timep.Y) > secp Then
                                g1.FillRectangle(PointBrush(ii), p(l).X - b, p(l).Y - b, a, a)
                                timep.X = p(l).X
                                timep.Y = p(l).Y
                            End If
                        End While
                    Else
                        While l > 0
                            l -= 1
                            If Abs(p(l).X - timep.X) + Abs(p(l).Y - timep.Y) > secp Then
                                g1.DrawRectangle(pensFill(ii), p(l).X - b, p(l).Y - b, a, a)
                                timep.X = p(l).X
                                timep.Y = p(l).Y
                            End If
                        End While
                    End If
                ElseIf PointType(ii) = 3 Then
                    a = 8 + pens(ii).Width
                    b = a \ 2
                    If FillColor(ii) Then
                        While l > 0
                            l -= 1
                            If Abs(p(l).X - timep.X) + Abs(p(l).Y - timep.Y) > secp Then
                                timep.X = p(l).X
                                timep.Y = p(l).Y
                                ' Diamond corners: left of, below, right of, then above the point.
                                p1(0).X = p(l).X - b
                                p1(0).Y = p(l).Y
                                p1(1).X = p(l).X
                                p1(1).Y = p1(0).Y + b
                                p1(2).X = p(l).X + b
                                p1(2).Y = p1(0).Y

                                p1(3).X = p1(1).X
                                p1(3).Y = p1(2).Y - b

                                g1.FillPolygon(PointBrush(ii), p1)
                            End If
                        End While
                    Else
                        While l > 0
                            l -= 1
                            If Abs(p(l).X - timep.X) + Abs(p(l).Y - timep.Y) > secp Then
                                timep.X = p(l).X
                                timep.Y = p(l).Y
                                p1(0).X = p(l).X - b
                                p1(0).Y = p(l).Y
                                p1(1).X = p(l).X
                                p1(1).Y = p1(0).Y + b
                                p1(2).X = p(l).X + b
                                p1(2).Y = p1(0).Y

                                p1(3).X = p1(1).X
                                p1(3).Y = p1(2).Y - b

                                g1.DrawPolygon(pensFill(ii), p1)
                            End If
                        End While
                    End If
                ElseIf PointType(ii) = 4 Then
                    a = 8 + pens(ii).Width
                    b = a \ 2
                    If FillColor(ii) Then
                        While l > 0
                            l -= 1
                            If Abs(p(l).X - timep.X) + Abs(p(l).Y - timep.Y) > secp Then
                                timep.X = p(l).X
                                timep.Y = p(l).Y
                                ' Apex up: the base corners lie below the point and the apex above
                                ' it.
                                p2(0).X = p(l).X - b
                                p2(0).Y = p(l).Y + b
                                p2(1).X = p(l).X + b
                                p2(1).Y = p2(0).Y
                                p2(2).X = p(l).X
                                p2(2).Y = p(l).Y - b
                                g1.FillPolygon(PointBrush(ii), p2)
                            End If
                        End While
                    Else
                        While l > 0
                            l -= 1
                            If Abs(p(l).X - timep.X) + Abs(p(l).Y - timep.Y) > secp Then
                                timep.X = p(l).X
                                timep.Y = p(l).Y
                                p2(0).X = p(l).X - b
                                p2(0).Y = p(l).Y + b
                                p2(1).X = p(l).X + b
                                p2(1).Y = p2(0).Y
                                p2(2).X = p(l).X
                                p2(2).Y = p(l).Y - b
                                g1.DrawPolygon(pensFill(ii), p2)
                            End If
                        End While
                    End If
                ElseIf PointType(ii) = 5 Then
                    a = 8 + pens(ii).Width
                    b = a \ 2
                    If FillColor(ii) Then
                        While l > 0
                            l -= 1
                            If Abs(p(l).X - timep.X) + Abs(p(l).Y - timep.Y) > secp Then
                                timep.X = p(l).X
                                timep.Y = p(l).Y
                                ' Apex down: the base lies above the point and the apex below it.
                                p2(0).X = p(l).X - b
                                p2(0).Y = p(l).Y - b
                                p2(1).X = p(l).X + b
                                p2(1).Y = p2(0).Y
                                p2(2).X = p(l).X
                                p2(2).Y = p(l).Y + b
                                g1.FillPolygon(PointBrush(ii), p2)
                            End If
                        End While

                    Else
                        While l > 0
                            l -= 1
                            If Abs(p(l).X - timep.X) + Abs(p(l).Y - timep.Y) > secp Then
                                timep.X = p(l).X
                                timep.Y = p(l).Y
                                p2(0).X = p(l).X - b
                                p2(0).Y = p(l).Y - b
                                p2(1).X = p(l).X + b
                                p2(1).Y = p2(0).Y
                                p2(2).X = p(l).X
                                p2(2).Y = p(l).Y + b
                                g1.DrawPolygon(pensFill(ii), p2)
                            End If
                        End While
                    End If

                ElseIf PointType(ii) = 6 Then
                    a = 8 + pens(ii).Width
                    b = a \ 2
                    If FillColor(ii) Then
                        While l > 0
                            l -= 1
                            If Abs(p(l).X - timep.X) + Abs(p(l).Y - timep.Y) > secp Then
                                timep.X = p(l).X
                                timep.Y = p(l).Y
                                ' Apex right: both base corners lie on the left edge.
                                p2(0).X = p(l).X - b
                                p2(0).Y = p(l).Y - b
                                p2(1).X = p2(0).X
                                p2(1).Y = p(l).Y + b
                                p2(2).X = p(l).X + b
                                p2(2).Y = p(l).Y
                                g1.FillPolygon(PointBrush(ii), p2)
                            End If
                        End While

                    Else
                        While l > 0
                            l -= 1
                            If Abs(p(l).X - timep.X) + Abs(p(l).Y - timep.Y) > secp Then
                                timep.X = p(l).X
                                timep.Y = p(l).Y
                                p2(0).X = p(l).X - b
                                p2(0).Y = p(l).Y - b
                                p2(1).X = p2(0).X
                                p2(1).Y = p(l).Y + b
                                p2(2).X = p(l).X + b
                                p2(2).Y = p(l).Y
                                g1.DrawPolygon(pensFill(ii), p2)
                            End If
                        End While
                    End If

                ElseIf PointType(ii) = 7 Then
                    a = 8 + pens(ii).Width
                    b = a \ 2
                    If FillColor(ii) Then
                        While l > 0
                            l -= 1
                            If Abs(p(l).X - timep.X) + Abs(p(l).Y - timep.Y) > secp Then
                                timep.X = p(l).X
                                timep.Y = p(l).Y
                                ' Apex left: the single point is on the left and the other two are
                                ' on the right edge.
                                p2(0).X = p(l).X - b
                                p2(0).Y = p(l).Y
                                p2(1).X = p(l).X + b
                                p2(1).Y = p(l).Y + b
                                p2(2).X = p2(1).X
                                p2(2).Y = p(l).Y - b
                                g1.FillPolygon(PointBrush(ii), p2)
                            End If
                        End While

                    Else
                        While l > 0
                            l -= 1
                            If Abs(p(l).X - timep.X) + Abs(p(l).Y - timep.Y) > secp Then
                                timep.X = p(l).X
                                timep.Y = p(l).Y
                                p2(0).X = p(l).X - b
                                p2(0).Y = p(l).Y
                                p2(1).X = p(l).X + b
                                p2(1).Y = p(l).Y + b
                                p2(2).X = p2(1).X
                                p2(2).Y = p(l).Y - b
                                g1.DrawPolygon(pensFill(ii), p2)
                            End If
                        End While
                    End If

                ElseIf PointType(ii) = 8 Then
                    ' Plus marker: a horizontal and a vertical stroke through the point, each with
                    ' a half-length of width + 2.
                    Dim pp As Pen = New Pen(PointBrush(ii), pens(ii).Width)
                    a = CInt(pens(ii).Width + 2)
                    While l > 0
                        l -= 1
                        If Abs(p(l).X - timep.X) + Abs(p(l).Y - timep.Y) > secp Then
                            timep.X = p(l).X
                            timep.Y = p(l).Y

                            p2(0).X = p(l).X - a
                            p2(0).Y = p(l).Y
                            p2(1).X = p(l).X + a
                            p2(1).Y = p(l).Y
                            g1.DrawLine(pp, p2(0), p2(1))

                            p2(0).X = p(l).X
                            p2(0).Y = p(l).Y - a
                            p2(1).X = p(l).X
                            p2(1).Y = p(l).Y + a

                            g1.DrawLine(pp, p2(0), p2(1))

                        End If
                    End While
                    pp.Dispose()
                ElseIf PointType(ii) = 9 Then
                    ' Cross marker: two diagonal strokes through the point.
                    Dim pp As Pen = New Pen(PointBrush(ii), pens(ii).Width)
                    a = CInt(pens(ii).Width + 2)
                    While l > 0
                        l -= 1
                        If Abs(p(l).X - timep.X) + Abs(p(l).Y - timep.Y) > secp Then
                            timep.X = p(l).X
                            timep.Y = p(l).Y
                            p2(0).X = p(l).X - a
                            p2(0).Y = p(l).Y - a
                            p2(1).X = p(l).X + a
                            p2(1).Y = p(l).Y + a
                            g1.DrawLine(pp, p2(0), p2(1))
                            p2(0).Y = p2(1).Y
                            p2(1).Y = p(l).Y - a
                            g1.DrawLine(pp, p2(0), p2(1))
                        End If
                    End While
                    pp.Dispose()
                ElseIf PointType(ii) = 10 Then
                    ' Code 10 skips thinning and marks every data point.
                    a = 5 + pens(ii).Width
                    b = a \ 2
                    If FillColor(ii) Then
                        While l > 0
                            l -= 1
                            g1.FillEllipse(PointBrush(ii), p(l).X - b, p(l).Y - b, a, a)

                        End While
                    Else
                        While l > 0
                            l -= 1
                            g1.DrawEllipse(pensFill(ii), p(l).X - b, p(l).Y - b, a, a)
                        End While
                    End If
                End If
            End If
        End While

        ' Cartesian chart only: the plot area is pasted with its bottom-left corner at (m, n).
        If Not PolorCoor Then g.DrawImage(cb1, m, n - j, k, j)
        If g1 IsNot g Then g1.Dispose()
        cb1.Dispose()
        ' Saved for the mouse handlers. In polar mode these hold the centre and radius, and the
        ' readout and selection are disabled there.
        PointMin(0) = m
        PointMin(1) = n
        PointMax(0) = k
        PointMax(1) = j
        i = xk.Length - 1
        ji = yk.Length - 1
        Dim xk1(i), yk1(ji) As Integer
        ' Polar axes: secx1 becomes pixels per ring, the radius divided by the number of tick
        ' steps. A radius of 248 with 5 ticks gives 62.
        If PolorCoor Then
            sf.Alignment = StringAlignment.Center
            If TitleName <> "" Then
                g.DrawString(TitleName, TitleFont, Brushes.Black, m, 10, sf)
            End If
            ji = yk.Length

            ji -= 1
            secx1 = (1.0 * j) / ji

            Dim data As Double = 0
            If IsGrids Then
                Dim gp As Pen = New Pen(New SolidBrush(Color.FromArgb(0, 0, 0)), 1)
                gp.DashStyle = Drawing2D.DashStyle.Custom
                gp.DashPattern = New Single() {1, 2}
                ' One dotted ring per tick after the first, each growing outward by secx1.
                For i = 1 To ji
                    data += secx1
                    a = CInt(data)
                    g.DrawEllipse(gp, m - a, n - a, a + a, a + a)
                Next
                data = 0
                p1(0).X = m
                p1(0).Y = n
                ' Eight spokes, at 0, 45 and so on through 315 degrees, each labelled at its outer
                ' end. data advances a quarter of pi per spoke, while i carries the degree label.
                For i = 0 To 330 Step 45

                    secy1 = math_sin(data)

                    p(0).X = CInt((j * secy1) + m)

                    secy1 = math_cos(data)

                    p(0).Y = CInt((j * secy1) + n)
                    g.DrawLine(gp, p(0), p1(0))
                    g.DrawString(i.ToString & "°", Me.Font, Brushes.Black, p(0))
                    data += Math.PI / 4
                Next
                gp.Dispose()
            End If

            sf.Alignment = StringAlignment.Far
            ' The radial scale is drawn 10 pixels left of the circle. data walks down and secy1
            ' walks up from the centre height, so each label appears twice, once above the centre
            ' and once below.
            m -= (j + 10)
            a = m - 7
            secy1 = n
            data = secy1
            For i = 1 To ji

                data += secx1
                secy1 -= secx1

                p(0).X = m
                p(0).Y = CInt(data)
                g.DrawLine(System.Drawing.Pens.Black, p(0).X, p(0).Y, p(0).X - 5, p(0).Y)
                g.DrawString(yk(i), Me.Font, Brushes.Black, a, p(0).Y - 5, sf)
                p(0).Y = CInt(secy1)
                g.DrawLine(System.Drawing.Pens.Black, p(0).X, p(0).Y, p(0).X - 5, p(0).Y)
                g.DrawString(yk(i), Me.Font, Brushes.Black, a, p(0).Y - 5, sf)
            Next
            g.DrawLine(System.Drawing.Pens.Black, m, n, m - 5, n)
            g.DrawString(yk(0), Me.Font, Brushes.Black, a, n - 5, sf)
            ' Vertical line joining the lowest and highest scale ticks.
            g.DrawLine(System.Drawing.Pens.Black, p(0).X, CInt(data), p(0).X, CInt(secy1))
            Dim ym As PointF
            ym = g.MeasureString(y_aiName, Y_axis_Font)
            ym.X += 1
            ym.Y += 1
            j = CInt(ym.Y)
            i = CInt(ym.X)
            Dim bsr As New Bitmap(i, j)
            Dim cgsr As Graphics = Graphics.FromImage(bsr)
            SetHQForGraph(cgsr)
            SetHQForGraph(g)
            cgsr.DrawString(y_aiName, Y_axis_Font, Brushes.Black, 0, 0)
            ' The y name is drawn on a small bitmap, then placed with a translate and a 270-degree
            ' turn so it reads upward near the left edge.
            g.TranslateTransform(5, n + i \ 2)
            g.RotateTransform(270)
            g.DrawImage(bsr, 0, 0, i, j)
            cgsr.Dispose()
            bsr.Dispose()
            g.Dispose()
            ' Polar mode stops here, skipping the Cartesian axes below.
            ShowPlotImage(cb)
            Exit Sub
        End If
        ' Pixel position of each tick, using the same mapping as the series points plus the plot
        ' area's left or bottom offset.
        For iii = 0 To i
            xk1(iii) = CInt(((x_Value(iii) - x_Value(0)) * secx1) + m)
        Next
        For iii = 0 To ji
            yk1(iii) = CInt(n - ((y_Value(iii) - y_Value(0)) * secy1))
        Next
        ' By default the vertical axis sits at the first x tick and the horizontal axis at the
        ' first y tick. Otherwise each axis moves to the pixel of its set data value.
        If Axis_Y_PositionIsDefault Then
            a = xk1(0)
        Else
            a = CInt(m + ((Axis_Y_Position - x_Value(0)) * secx1))
        End If
        If Axis_X_PositionIsDefault Then
            l = yk1(0)
        Else
            l = CInt(n - ((Axis_X_Position - y_Value(0)) * secy1))
        End If
        sf.Alignment = StringAlignment.Center
        g.DrawLine(System.Drawing.Pens.Black, xk1(0), l, xk1(i), l)
        g.DrawLine(System.Drawing.Pens.Black, a, yk1(0), a, yk1(ji))
        ' Major ticks of 5 pixels carry labels, and a 3-pixel minor tick marks each midpoint. The
        ' last tick is drawn after the loop because it has no following midpoint.
        For iii = 0 To i - 1
            b = (xk1(iii) + xk1(iii + 1)) \ 2
            g.DrawLine(System.Drawing.Pens.Black, xk1(iii), l + 5, xk1(iii), l)
            g.DrawLine(System.Drawing.Pens.Black, b, l + 3, b, l)
            g.DrawString(xk(iii), Me.Font, Brushes.Black, xk1(iii), l + 10, sf)
        Next

        g.DrawLine(System.Drawing.Pens.Black, xk1(i), l + 5, xk1(i), l)
        g.DrawString(xk(i), Me.Font, Brushes.Black, xk1(i), l + 10, sf)
        sf.Alignment = StringAlignment.Far
        ' y labels are right-aligned 7 pixels left of the vertical axis.
        m = a - 7
        For iii = 0 To ji - 1
            b = (yk1(iii) + yk1(iii + 1)) \ 2
            g.DrawLine(System.Drawing.Pens.Black, a, yk1(iii), a - 5, yk1(iii))
            g.DrawLine(System.Drawing.Pens.Black, a, b, a - 3, b)
            g.DrawString(yk(iii), Me.Font, Brushes.Black, m, yk1(iii) - 5, sf)
        Next
        g.DrawLine(System.Drawing.Pens.Black, a, yk1(ji), a - 5, yk1(ji))
        g.DrawString(yk(ji), Me.Font, Brushes.Black, m, yk1(ji) - 5, sf)
        sf.Alignment = StringAlignment.Center
        ' Dotted grid lines run through every tick, spanning the first to last tick of the other
        ' axis.
        If IsGrids Then
            Dim gp As Pen = New Pen(New SolidBrush(Color.FromArgb(0, 0, 0)), 1)
            gp.DashStyle = Drawing2D.DashStyle.Custom
            gp.DashPattern = New Single() {1, 2}
            j = yk1(0)
            n = yk1(ji)
            For iii = 0 To xk1.Length - 1
                g.DrawLine(gp, xk1(iii), j, xk1(iii), n)
            Next
            m = xk1(0)
            n = xk1(i)
            For iii = 0 To yk1.Length - 1
                g.DrawLine(gp, m, yk1(iii), n, yk1(iii))
            Next
            gp.Dispose()
        End If
        i = xk.Length - 1
        ' m is now the horizontal middle of the tick span. The x name goes 20 pixels below the
        ' lowest y tick, and the title goes near the top.
        m = (xk1(i) + xk1(0)) \ 2

        g.DrawString(x_aisName, X_axis_Font, Brushes.Black, m, yk1(0) + 20, sf)

        If TitleName <> "" Then
            g.DrawString(TitleName, TitleFont, Brushes.Black, m, 10, sf)
        End If
        ji = yk.Length - 1

        ' n is the vertical middle of the y tick span, used to centre the rotated y name.
        n = (yk1(ji) + yk1(0)) \ 2

        sf.FormatFlags = StringFormatFlags.DirectionVertical
        Dim ym1 As PointF
        ym1 = g.MeasureString(y_aiName, Y_axis_Font)
        ym1.X += 1
        ym1.Y += 1
        ji = CInt(ym1.Y)
        i = CInt(ym1.X)
        Dim bs As New Bitmap(i, ji)
        Dim cg As Graphics = Graphics.FromImage(bs)
        SetHQForGraph(cg)
        cg.DrawString(y_aiName, Y_axis_Font, Brushes.Black, 0, 0)
        SetHQForGraph(g)
        ' Translating to n plus half the text width and turning 270 degrees makes the text run
        ' upward, centred on n; a 40-pixel name runs from 20 pixels below n to 20 above.
        g.TranslateTransform(20, n + i \ 2)
        g.RotateTransform(270)
        g.DrawImage(bs, 0, 0, i, ji)
        cg.Dispose()
        bs.Dispose()
        g.Dispose()

        ' cb is not disposed here because the picture box keeps showing it; ShowPlotImage releases
        ' it when the next image replaces it.
        ShowPlotImage(cb)
    End Sub

    ''' <summary>
    ''' Shows img in the picture box and releases the image it replaces.
    ''' </summary>
    Private Sub ShowPlotImage(img As Image)
        Dim oldImage As Image = PictureBox_Plot.Image
        PictureBox_Plot.Image = img
        ' Skipping the dispose when the same image is passed again keeps the box from showing a
        ' disposed image.
        If oldImage IsNot Nothing AndAlso oldImage IsNot img Then oldImage.Dispose()
    End Sub

    ''' <summary>
    ''' The series item is the direct owner of this item, and the pen colour changes only if the
    ''' dialog is confirmed.
    ''' </summary>
    Private Sub Color_Click(sender As Object, e As EventArgs)
        Dim m As ToolStripMenuItem = sender.OwnerItem
        Dim fr As New ColorDialog
        If fr.ShowDialog = DialogResult.OK Then
            Dim i As Int32 = GetIndex(m)
            pens(i).Color = fr.Color
            Plot()
        End If
    End Sub

    ''' <summary>
    ''' Renames the series. The menu text and PlotName change together so GetIndex still finds the
    ''' series, and the widest name is remeasured because the legend width depends on it. Empty or
    ''' unchanged input does nothing.
    ''' </summary>
    Private Sub Name_Click(sender As Object, e As EventArgs)
        Dim m As ToolStripMenuItem = sender.OwnerItem
        Dim wasTopMost As Boolean = Me.TopMost
        Me.TopMost = False
        Dim s As String = InputBoxStr("", "", m.Text, Me.Font)
        If s <> m.Text And s <> "" Then
            m.Text = s
            Dim i As Int32 = GetIndex(m)
            PlotName(i) = s
            Dim g As Graphics
            Dim len As Integer
            g = PictureBox_Plot.CreateGraphics
            CurveNameLength = 0
            For Each s In PlotName
                len = CInt(g.MeasureString(s, Me.Font).Width)
                If len > CurveNameLength Then
                    CurveNameLength = len
                End If
            Next
            g.Dispose()
            Plot()
        End If
        Me.TopMost = wasTopMost
    End Sub

    ''' <summary>
    ''' Toggles straight-segment drawing for the series and swaps the item text between its two
    ''' captions.
    ''' </summary>
    Private Sub LineType_Click(sender As Object, e As EventArgs)
        Dim m As ToolStripMenuItem = sender.OwnerItem
        Dim i As Int32 = GetIndex(m)
        IsCourv(i) = Not IsCourv(i)
        If sender.text = "折线" Then
            sender.text = "曲线"
        Else
            sender.text = "折线"
        End If
        Plot()
    End Sub

    ''' <summary>
    ''' Accepts widths from 1 to 72. CInt rounds the input, and out-of-range, unchanged or
    ''' non-numeric values are ignored without a message. Marker sizes follow the new width too.
    ''' </summary>
    Private Sub LineWidth_Click(sender As Object, e As EventArgs)
        Dim m As ToolStripMenuItem = sender.OwnerItem
        Dim wasTopMost As Boolean = Me.TopMost
        Me.TopMost = False

        Dim i As Int32 = GetIndex(m)
        Dim s As String = InputBoxStr("请输入线宽(1-72)的数值", "线宽", pens(i).Width.ToString, Me.Font)
        s = s.Replace(" ", "")
        If s <> "" Then
            Dim j As Int32
            Try
                j = CInt(s)
                If j < 1 Or j > 72 Or j = pens(i).Width Then
                    Me.TopMost = wasTopMost
                    Exit Sub
                End If
            Catch ex As Exception
                Me.TopMost = wasTopMost
                Exit Sub
            End Try
            pens(i).Width = j
            Plot()
        End If
        Me.TopMost = wasTopMost
    End Sub
    ''' <summary>
    ''' Returns the series index for a menu item by matching its text against the top-level items
    ''' from position 8 onward, so the item at position 10 gives series 2. The first match wins when
    ''' names repeat, and 0 is returned when nothing matches.
    ''' </summary>
    Private Function GetIndex(f1 As Object) As Int32
        Dim st As String = f1.text
        Dim i As Integer
        For i = 8 To ContextMenuStrip1.Items.Count - 1
            If ContextMenuStrip1.Items(i).Text = st Then
                Return i - 8
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Saves the current picture-box image, including any lines or selection marks drawn on it. The
    ''' format follows the name's ending; a name that matches none of the checks, such as one ending
    ''' in .jpg, is written as TIFF. Save errors are caught and shown.
    ''' </summary>
    Private Sub 保存ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 图片ToolStripMenuItem.Click
        Dim fr As New SaveFileDialog
        fr.FileName = "Plot_" + Now.Year.ToString + "_" + Now.Month.ToString + "_" + Now.Day.ToString + "_" + Environment.TickCount.ToString
        fr.Filter = "*.png|*.png|*.jpeg,*jpg|*.jpeg|*.bmp|*.bmp|*.tiff|*.tiff|*.wmf|*.wmf|*.MemoryBmp|*.MemoryBmp|*.Emf|*.Emf|*.Exif|*.Exif"
        If fr.ShowDialog = DialogResult.OK Then
            Dim b As Bitmap = CType(PictureBox_Plot.Image, Bitmap)
            Try
                If fr.FileName.ToLower.EndsWith("jpeg") Then
                    b.Save(fr.FileName, Imaging.ImageFormat.Jpeg)

                ElseIf fr.FileName.ToLower.EndsWith("bmp") Then
                    b.Save(fr.FileName, Imaging.ImageFormat.Bmp)
                ElseIf fr.FileName.ToLower.EndsWith("png") Then
                    b.Save(fr.FileName, Imaging.ImageFormat.Png)
                ElseIf fr.FileName.ToLower.EndsWith("wmf") Then
                    b.Save(fr.FileName, Imaging.ImageFormat.Wmf)
                ElseIf fr.FileName.ToLower.EndsWith("exif") Then
                    b.Save(fr.FileName, Imaging.ImageFormat.Exif)
                ElseIf fr.FileName.ToLower.EndsWith("emf") Then
                    b.Save(fr.FileName, Imaging.ImageFormat.Emf)
                ElseIf fr.FileName.ToLower.EndsWith("memorybmp") Then
                    b.Save(fr.FileName, Imaging.ImageFormat.MemoryBmp)
                Else
                    b.Save(fr.FileName, Imaging.ImageFormat.Tiff)
                End If
                GotoFileAndSelectFile(fr.FileName)
            Catch ex As Exception
                MessageBox.Show("保存文件出错:" + ex.Message)
            End Try


        End If
    End Sub

    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click
        IsGrids = Not IsGrids
        Plot()
    End Sub

    ''' <summary>
    ''' Runs in this order: a Ctrl-drag moves the form and returns; otherwise the readout, the
    ''' selection crosshair and the edge-resize cursor logic each run.
    ''' </summary>
    Private Sub PictureBox_Plot_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox_Plot.MouseMove
        If MouseLeftDown And CtrlDown Then
            Me.Left = Melocation.X + Cursor.Position.X - MouseLocation.X
            Me.Top = Melocation.Y + Cursor.Position.Y - MouseLocation.Y
            Exit Sub
        End If
        Dim poi As Point
        If ShowMouse Then
            poi.X = e.X
            poi.Y = e.Y
            Dim p, q As Double
            ' Inverse of Plot's mapping: (pixel - left) times the tick span divided by the plot
            ' width, plus the first tick. With left 80, width 630 and ticks 0 to 10, pixel 395
            ' reads as 5. y uses the bottom edge and is flipped.
            p = ((poi.X - PointMin(0)) * (x_Value(x_Value.Length - 1) - x_Value(0))) / PointMax(0) + x_Value(0)
            q = ((PointMin(1) - poi.Y) * (y_Value(y_Value.Length - 1) - y_Value(0))) / PointMax(1) + y_Value(0)
            Label_showpoint.Left = poi.X
            Label_showpoint.Top = poi.Y + 24
            Label_showpoint.Text = p.ToString + "," + q.ToString
        End If
        ' While a selection is open, a crosshair is drawn on a fresh copy of BitImage, plus a
        ' rectangle to the cursor once the first corner is set. ShowPlotImage disposes the
        ' previous frame.
        If Point2.X = -1 Then
            Dim bmp As New Bitmap(BitImage)
            Dim g As Graphics = Graphics.FromImage(bmp)
            SetHQForGraph(g)
            g.DrawLine(System.Drawing.Pens.Blue, 0, e.Y, bmp.Width, e.Y)
            g.DrawLine(System.Drawing.Pens.Blue, e.X, 0, e.X, bmp.Height)
            If Point1.X <> -1 Then
                g.DrawLine(System.Drawing.Pens.Blue, Point1.X, e.Y, Point1.X, Point1.Y)
                g.DrawLine(System.Drawing.Pens.Blue, e.X, e.Y, e.X, Point1.Y)

                g.DrawLine(System.Drawing.Pens.Blue, Point1.X, e.Y, e.X, e.Y)
                g.DrawLine(System.Drawing.Pens.Blue, Point1.X, Point1.Y, e.X, Point1.Y)
            End If
            g.Dispose()
            ShowPlotImage(bmp)
        End If
        ' Edge resizing, after MouseDown switched the cursor: the form grows by the cursor's
        ' movement since CursorPoint, and CursorPoint advances only when the new size is over 50
        ' pixels.
        If Cursors.SizeWE = sender.Cursor Then
            Dim t As Integer = Cursor.Position.X - CursorPoint.X
            t += Me.Width
            If t > 50 Then
                Me.Width = t
                CursorPoint.X = Cursor.Position.X
            End If
        ElseIf Cursors.SizeNS = sender.Cursor Then
            Dim t As Integer = Cursor.Position.Y - CursorPoint.Y
            t += Me.Height
            If t > 50 Then
                Me.Height = t
                CursorPoint.Y = Cursor.Position.Y
            End If
        Else
            ' Within 7 pixels of the form's width, or 47 of its height, the cursor becomes SizeAll
            ' to show a resize handle. The previous cursor is saved so it can be restored on
            ' leaving that zone.
            If sender.PointToClient(Cursor.Position).X + 7 > Me.Width Then
                If sender.Cursor <> Cursors.SizeAll Then
                    OldCursor = sender.Cursor
                    sender.Cursor = Cursors.SizeAll
                End If
            ElseIf sender.PointToClient(Cursor.Position).y + 7 + 40 > Me.Height Then
                If sender.Cursor <> Cursors.SizeAll Then
                    OldCursor = sender.Cursor
                    sender.Cursor = Cursors.SizeAll
                End If
            Else
                If sender.Cursor = Cursors.SizeAll Or sender.Cursor = Cursors.SizeWE Or sender.Cursor = Cursors.SizeNS Then
                    sender.Cursor = OldCursor
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Toggles the coordinate readout label and swaps the menu caption and tooltip.
    ''' </summary>
    Private Sub 启用ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 启用ToolStripMenuItem.Click
        If ShowMouse = False Then
            ShowMouse = True
            Me.Label_showpoint.Show()
            Label_showpoint.Text = ""
            启用ToolStripMenuItem.Text = "取消(示点)"
            启用ToolStripMenuItem.ToolTipText = "取消鼠标移动时显示坐标值的功能."
        Else
            ShowMouse = False
            Label_showpoint.Hide()
            启用ToolStripMenuItem.Text = "示点"
            启用ToolStripMenuItem.ToolTipText = "开启鼠标移动时显示坐标值的功能."
        End If
    End Sub

    ''' <summary>
    ''' Copies whatever the readout label currently shows.
    ''' </summary>
    Private Sub 取值ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 取值ToolStripMenuItem.Click
        Clipboard.Clear()
        Clipboard.SetText(Label_showpoint.Text)
        MessageBox.Show("已经复制[" + Label_showpoint.Text + "]到剪贴板!", "复制坐标值")
    End Sub

    ''' <summary>
    ''' Draws a horizontal line at the right-click spot on a copy of the image. The next Plot
    ''' redraws from the fields and removes it.
    ''' </summary>
    Private Sub 绘水平直线ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 绘水平直线ToolStripMenuItem.Click
        Dim bmp As New Bitmap(PictureBox_Plot.Image)
        Dim g As Graphics = Graphics.FromImage(bmp)
        Dim p As Point = PictureBox_Plot.PointToClient(Mouse_Position)
        SetHQForGraph(g)
        g.DrawLine(System.Drawing.Pens.Black, 40, p.Y, PictureBox_Plot.Width - 25, p.Y)

        PictureBox_Plot.Image = bmp
    End Sub

    ''' <summary>
    ''' Vertical line at the right-click spot, from 25 pixels below the top to 25 above the bottom.
    ''' </summary>
    Private Sub 绘垂直直线ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 绘垂直直线ToolStripMenuItem.Click
        Dim bmp As New Bitmap(PictureBox_Plot.Image)
        Dim g As Graphics = Graphics.FromImage(bmp)
        Dim p As Point = PictureBox_Plot.PointToClient(Mouse_Position)
        SetHQForGraph(g)
        g.DrawLine(System.Drawing.Pens.Black, p.X, 25, p.X, PictureBox_Plot.Height - 25)

        PictureBox_Plot.Image = bmp
    End Sub

    ''' <summary>
    ''' Records where the menu was opened, for the line-drawing items.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        Mouse_Position.Y = Cursor.Position.Y
        Mouse_Position.X = Cursor.Position.X
    End Sub

    ''' <summary>
    ''' Draws both lines through the right-click spot.
    ''' </summary>
    Private Sub 绘XY轴直线ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 绘XY轴直线ToolStripMenuItem.Click
        Dim bmp As New Bitmap(PictureBox_Plot.Image)
        Dim g As Graphics = Graphics.FromImage(bmp)
        Dim p As Point = PictureBox_Plot.PointToClient(Mouse_Position)
        SetHQForGraph(g)
        g.DrawLine(System.Drawing.Pens.Black, p.X, 25, p.X, PictureBox_Plot.Height - 25)
        g.DrawLine(System.Drawing.Pens.Black, 40, p.Y, PictureBox_Plot.Width - 25, p.Y)
        PictureBox_Plot.Image = bmp
    End Sub

    ''' <summary>
    ''' Any change, including an empty name, is applied and redrawn.
    ''' </summary>
    Private Sub 名称ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 名称ToolStripMenuItem.Click
        Dim wasTopMost As Boolean = Me.TopMost
        Me.TopMost = False
        Dim s As String = InputBoxStr("请在下面输入文本", "X轴名称", x_aisName, Me.Font)
        If s <> x_aisName Then
            x_aisName = s
            Plot()
        End If
        Me.TopMost = wasTopMost
    End Sub

    ''' <summary>
    ''' Same as the x name, but for the y axis.
    ''' </summary>
    Private Sub 名称ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 名称ToolStripMenuItem1.Click
        Dim wasTopMost As Boolean = Me.TopMost
        Me.TopMost = False
        Dim s As String = InputBoxStr("请在下面输入文本", "Y轴名称", y_aiName, Me.Font)
        If s <> y_aiName Then
            y_aiName = s
            Plot()
        End If
        Me.TopMost = wasTopMost
    End Sub

    Private Sub 字体ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 字体ToolStripMenuItem.Click
        SetFont(X_axis_Font)
    End Sub
    ''' <summary>
    ''' obj is ByRef, so the chosen font replaces the field passed in. The y and title fields may
    ''' start as the same Font object, but replacing one leaves the others unchanged.
    ''' </summary>
    Private Sub SetFont(ByRef obj As Font)
        Dim fr As New FontDialog
        fr.Font = obj
        If fr.ShowDialog = DialogResult.OK Then
            obj = fr.Font
            Plot()
        End If
    End Sub

    Private Sub 字体ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 字体ToolStripMenuItem1.Click
        SetFont(Y_axis_Font)
    End Sub

    ''' <summary>
    ''' Whitespace-only input clears the title, which Plot then leaves out.
    ''' </summary>
    Private Sub 文本ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 文本ToolStripMenuItem.Click
        Dim wasTopMost As Boolean = Me.TopMost
        Me.TopMost = False
        Dim s As String = InputBoxStr("", "标题", TitleName, Me.Font)
        If s.Replace(" ", "") = "" Then s = ""
        If s <> TitleName Then
            TitleName = s
            Plot()
        End If
        Me.TopMost = wasTopMost
    End Sub

    Private Sub 字体ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles 字体ToolStripMenuItem2.Click
        SetFont(TitleFont)
    End Sub

    ''' <summary>
    ''' Toggles polar mode. The readout, selection and axis-position items are turned off in polar
    ''' mode, whose PointMin and PointMax hold the centre and radius rather than the Cartesian plot
    ''' area; an active readout is switched off first.
    ''' </summary>
    Private Sub 极坐标ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 极坐标ToolStripMenuItem.Click
        PolorCoor = Not PolorCoor

        If PolorCoor Then
            取值ToolStripMenuItem.Enabled = False
            极坐标ToolStripMenuItem.Text = "横纵坐标"
            启用ToolStripMenuItem.Enabled = False
            ToolStripMenuItem4.Enabled = False
            位置ToolStripMenuItem.Visible = False
            位置ToolStripMenuItem1.Visible = False
            If ShowMouse Then
                启用ToolStripMenuItem_Click(Nothing, Nothing)
            End If
            ToolStripMenuItem3.Visible = False
        Else
            位置ToolStripMenuItem.Visible = True
            位置ToolStripMenuItem1.Visible = True
            极坐标ToolStripMenuItem.Text = "极坐标"
            启用ToolStripMenuItem.Enabled = True
            取值ToolStripMenuItem.Enabled = True
            ToolStripMenuItem4.Enabled = True
            ToolStripMenuItem3.Visible = True
        End If
        Plot()
    End Sub

    ''' <summary>
    ''' Sets a new y step with automatic placement. When SetCoordinateObj rejects it, for example a
    ''' step of 2 over a range of 100, nothing changes and no message appears. y_Length is
    ''' remeasured because the labels changed.
    ''' </summary>
    Private Sub 间距ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 间距ToolStripMenuItem.Click
        Dim wasTopMost As Boolean = Me.TopMost
        Me.TopMost = False
        ' The default text is the step between the first two tick values, or empty when there is
        ' only one tick.
        Dim s As String = InputBoxStr("输入每个刻度的间隔值", "间隔", If(y_Value.Length > 1, CStr(y_Value(1) - y_Value(0)), ""), Me.Font)
        Dim se As Double = 0
        Try
            se = CDbl(s)
        Catch ex As Exception
            MessageBox.Show("输入数据有误:" + ex.Message)
            Me.TopMost = wasTopMost
            Exit Sub
        End Try
        If SetCoordinateObj(Max_Y, Min_y, y_Value, yk, se) Then
            y_Length = 0
            Dim k As Integer
            Dim g As Graphics = PictureBox_Plot.CreateGraphics
            For Each s In yk
                k = CInt(g.MeasureString(s, Me.Font).Width)

                If k > y_Length Then y_Length = k
            Next
            g.Dispose()
            Plot()
        End If
        Me.TopMost = wasTopMost
    End Sub

    ''' <summary>
    ''' Sets the first y tick while keeping the current step. The start must not exceed Min_y, and
    ''' Max_Y must lie within 30 steps of it. Entering 0 means automatic placement, and a single
    ''' existing tick gives a step of 0, which is rejected whenever the range is non-empty.
    ''' </summary>
    Private Sub 起始ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 起始ToolStripMenuItem.Click
        Dim wasTopMost As Boolean = Me.TopMost
        Me.TopMost = False
        Dim s As String = InputBoxStr("输入起始值", "起始", yk(0), Me.Font)
        Dim se As Double = 0
        Try
            se = CDbl(s)
        Catch ex As Exception
            MessageBox.Show("输入数据有误:" + ex.Message)
            Me.TopMost = wasTopMost
            Exit Sub
        End Try
        Me.TopMost = wasTopMost
        If SetCoordinateObj(Max_Y, Min_y, y_Value, yk, If(y_Value.Length > 1, y_Value(1) - y_Value(0), 0), se) Then
            y_Length = 0
            Dim k As Integer
            Dim g As Graphics = PictureBox_Plot.CreateGraphics
            For Each s In yk
                k = CInt(g.MeasureString(s, Me.Font).Width)

                If k > y_Length Then y_Length = k
            Next
            g.Dispose()
            Plot()
        End If
    End Sub

    ''' <summary>
    ''' Replaces the y label text only; the tick values and positions stay the same. The count must
    ''' match, so with 5 ticks the input needs 5 comma-separated entries, and a wrong count offers
    ''' to try again with the same text.
    ''' </summary>
    Private Sub 刻度值ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 刻度值ToolStripMenuItem.Click
        Dim s As String = ""
        Dim wasTopMost As Boolean = Me.TopMost
        Me.TopMost = False
        Dim s2 As String()
        While True
            s = InputBoxStr("输入" + yk.Length.ToString + "刻度,每个刻度以逗号分隔", "刻度值", s, Me.Font)
            If s = "" Then
                Me.TopMost = wasTopMost
                Exit Sub
            Else
                s2 = s.Split(",")
                If s2.Length = yk.Length Then Exit While
                If MessageBox.Show("必须输入" + yk.Length.ToString + "个刻度,是否重新输入", "输入有误", MessageBoxButtons.YesNo) <> DialogResult.Yes Then
                    Me.TopMost = wasTopMost
                    Exit Sub
                End If
            End If
        End While
        Dim i As Int32
        i = s2.Length
        Dim g As Graphics = PictureBox_Plot.CreateGraphics
        y_Length = 0
        While i > 0
            i -= 1
            yk(i) = s2(i)
            Dim k As Integer = CInt(g.MeasureString(yk(i), Me.Font).Width)
            If k > y_Length Then y_Length = k
        End While
        g.Dispose()
        Plot()
        Me.TopMost = wasTopMost
    End Sub

    ''' <summary>
    ''' x counterpart of the y step item. The x labels' width isn't part of the layout, so nothing
    ''' is remeasured.
    ''' </summary>
    Private Sub 间距ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 间距ToolStripMenuItem1.Click
        Dim wasTopMost As Boolean = Me.TopMost
        Me.TopMost = False
        Dim s As String = InputBoxStr("输入每个刻度的间隔值", "间隔", If(x_Value.Length > 1, CStr(x_Value(1) - x_Value(0)), ""), Me.Font)
        Dim se As Double = 0
        Try
            se = CDbl(s)
        Catch ex As Exception
            MessageBox.Show("输入数据有误:" + ex.Message)
            Me.TopMost = wasTopMost
            Exit Sub
        End Try
        Me.TopMost = wasTopMost
        If SetCoordinateObj(Max_X, Min_x, x_Value, xk, se) Then
            Plot()
        End If
    End Sub

    ''' <summary>
    ''' x counterpart of the y start item.
    ''' </summary>
    Private Sub 起始ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 起始ToolStripMenuItem1.Click
        Dim wasTopMost As Boolean = Me.TopMost
        Me.TopMost = False
        Dim s As String = InputBoxStr("输入起始值", "起始", xk(0), Me.Font)
        Dim se As Double = 0
        Try
            se = CDbl(s)
        Catch ex As Exception
            MessageBox.Show("输入数据有误:" + ex.Message)
            Me.TopMost = wasTopMost
            Exit Sub
        End Try
        Me.TopMost = wasTopMost
        If SetCoordinateObj(Max_X, Min_x, x_Value, xk, If(x_Value.Length > 1, x_Value(1) - x_Value(0), 0), se) Then
            Plot()
        End If
    End Sub

    ''' <summary>
    ''' Redraws at most once per 64 milliseconds of TickCount, and isInit_ is cleared during Plot so
    ''' a nested Resize does nothing. A resize that falls inside that window is not drawn until a
    ''' later event redraws.
    ''' </summary>
    Private Sub FormPlot_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        If isInit_ Then
            If Environment.TickCount > t_ + 64 Then
                isInit_ = False
                Plot()
                t_ = Environment.TickCount
                isInit_ = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' x counterpart of the y label item. No remeasuring is needed, since x label widths don't
    ''' affect the layout.
    ''' </summary>
    Private Sub 刻度值ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 刻度值ToolStripMenuItem1.Click
        Dim s As String = ""
        Dim wasTopMost As Boolean = Me.TopMost
        Me.TopMost = False
        Dim s2 As String()
        While True
            s = InputBoxStr("输入" + xk.Length.ToString + "刻度,每个刻度以逗号分隔", "刻度值", s, Me.Font)
            If s = "" Then
                Me.TopMost = wasTopMost
                Exit Sub
            Else
                s2 = s.Split(",")
                If s2.Length = xk.Length Then Exit While
                If MessageBox.Show("必须输入" + xk.Length.ToString + "个刻度,是否重新输入", "输入有误", MessageBoxButtons.YesNo) <> DialogResult.Yes Then
                    Me.TopMost = wasTopMost
                    Exit Sub
                End If
            End If
        End While
        Dim i As Int32
        i = s2.Length
        While i > 0
            i -= 1
            xk(i) = s2(i)
        End While
        Plot()
        Me.TopMost = wasTopMost
    End Sub

    ''' <summary>
    ''' Starts a selection: snapshots the current image into BitImage, clears both corners and
    ''' disables the items that change the image, then enables 重置ToolStripMenuItem.
    ''' </summary>
    Private Sub ToolStripMenuItem4_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem4.Click
        Dim st As Boolean = False
        BitImage = New Bitmap(PictureBox_Plot.Image)
        Point1.X = -1
        Point2.X = -1
        极坐标ToolStripMenuItem.Enabled = st
        绘XY轴直线ToolStripMenuItem.Enabled = st
        绘垂直直线ToolStripMenuItem.Enabled = st
        绘水平直线ToolStripMenuItem.Enabled = st
        If st Then 确定ToolStripMenuItem.Enabled = False
        st = Not st
        重置ToolStripMenuItem.Enabled = st
    End Sub

    ''' <summary>
    ''' Clears both corners but keeps the snapshot, so the next click starts a new rectangle.
    ''' </summary>
    Private Sub 重置ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 重置ToolStripMenuItem.Click
        Point1.X = -1
        Point2.X = -1
        确定ToolStripMenuItem.Enabled = False
    End Sub

    ''' <summary>
    ''' The first click sets Point1. The second sets Point2, draws the rectangle on a copy of the
    ''' snapshot and enables confirming. Later clicks are ignored until the corners are cleared.
    ''' </summary>
    Private Sub PictureBox_Plot_Click(sender As Object, e As EventArgs) Handles PictureBox_Plot.Click
        If Point2.X = -1 Then
            Dim p As Point = PictureBox_Plot.PointToClient(Cursor.Position)
            If Point1.X = -1 Then
                Point1.X = p.X
                Point1.Y = p.Y
            Else
                Point2.X = p.X
                Point2.Y = p.Y

                确定ToolStripMenuItem.Enabled = True
                Dim bmp As New Bitmap(BitImage)
                Dim g As Graphics = Graphics.FromImage(bmp)
                If Point1.X <> -1 Then
                    SetHQForGraph(g)
                    g.DrawLine(System.Drawing.Pens.Blue, Point1.X, Point2.Y, Point1.X, Point1.Y)
                    g.DrawLine(System.Drawing.Pens.Blue, Point2.X, Point2.Y, Point2.X, Point1.Y)
                    g.DrawLine(System.Drawing.Pens.Blue, Point1.X, Point2.Y, Point2.X, Point2.Y)
                    g.DrawLine(System.Drawing.Pens.Blue, Point1.X, Point1.Y, Point2.X, Point1.Y)
                End If
                PictureBox_Plot.Image = bmp
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns both corners into data values with the readout's mapping. After the swaps, the
    ''' variable xmin holds the larger x and xmax the smaller, and ymin holds the larger y; they are
    ''' assigned to the new form's Max and Min fields in that sense.
    ''' </summary>
    Private Sub 确定ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 确定ToolStripMenuItem.Click
        Dim xmin As Double = ((Point1.X - PointMin(0)) * (x_Value(x_Value.Length - 1) - x_Value(0))) / PointMax(0) + x_Value(0)
        Dim xmax As Double = ((Point2.X - PointMin(0)) * (x_Value(x_Value.Length - 1) - x_Value(0))) / PointMax(0) + x_Value(0)
        If xmin < xmax Then
            Dim t As Double = xmin
            xmin = xmax
            xmax = t
        End If
        Dim ymax As Double = ((PointMin(1) - Point1.Y) * (y_Value(y_Value.Length - 1) - y_Value(0))) / PointMax(1) + y_Value(0)
        Dim ymin As Double = ((PointMin(1) - Point2.Y) * (y_Value(y_Value.Length - 1) - y_Value(0))) / PointMax(1) + y_Value(0)
        If ymin < ymax Then
            Dim t As Double = ymin
            ymin = ymax
            ymax = t
        End If

        ' Rejects a rectangle lying wholly beyond the data range on either axis.
        If xmin < Min_x Or xmax > Max_X Or ymin < Min_y Or ymax > Max_Y Then
            MessageBox.Show("选区范围没有任何数据", "失败")
        Else
            ' The new form shares Matrix_x, Matrix_y and each series' Pen and Brush objects, so a
            ' colour or width changed in one window also changes the other. Because pens(0) is
            ' set, the new form's Load keeps these styles.
            Dim f As New FormPlot
            f.IsPlotLine = True
            f.Matrix_x = Matrix_x
            f.Matrix_y = Matrix_y
            f.Max_X = xmin
            f.Min_x = xmax
            f.Max_Y = ymin
            f.Min_y = ymax
            f.x_aisName = x_aisName
            f.y_aiName = y_aiName
            f.TitleName = TitleName
            f.X_axis_Font = X_axis_Font
            f.Y_axis_Font = Y_axis_Font
            f.TitleFont = TitleFont
            f.BackColorOut_Plot = BackColorOut_Plot
            f.BackColorIn_Plot = BackColorIn_Plot
            Dim i As Integer
            i = Matrix_x.Length - 1
            ' ReDim sizes each style array of the new form to the series count before copying.
            ReDim f.PlotName(i), f.PointType(i), f.PointBrush(i), f.pens(i), f.IsCourv(i), f.ShowLine(i), f.pensFill(i), f.FillColor(i)
            Dim j As Int32 = Matrix_y.Length - 1
            i = 0

            While i <= j
                f.PlotName(i) = PlotName(i)
                f.PointType(i) = PointType(i)
                f.PointBrush(i) = PointBrush(i)
                f.pens(i) = pens(i)
                f.IsCourv(i) = IsCourv(i)
                f.ShowLine(i) = ShowLine(i)
                f.pensFill(i) = pensFill(i)
                f.FillColor(i) = FillColor(i)
                i += 1
            End While
            f.IsImplicitFunction = Me.IsImplicitFunction
            f.Show()
        End If
        ' The corners are cleared, and selection restarts with a new snapshot of this window's
        ' image.
        Point1.X = -1
        Point2.X = -1
        ToolStripMenuItem4_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Exports the series data by appending each series' x and y matrices to FormNumber.Math1,
    ''' passing their indices to the writer in x, y pairs, then shrinking Math1 back. With 5
    ''' existing entries and 2 series, indices 5 to 8 are written and then removed again.
    ''' </summary>
    Private Sub 数据ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 数据ToolStripMenuItem.Click
        Dim sf As New SaveFileDialog
        sf.Filter = "*.txt|*.txt|*.xls|*.xls"
        sf.Title = "选择要保存的文件名"
        ' The default file name comes from the current time, with its separators turned into
        ' underscores.
        Dim twirl As String = Now.ToString.Replace(" ", "_").Replace(":", "_").Replace("-", "_").Replace("/", "_")
        Dim pot1(0), pot2(0), i, ji, l, maxm As Int32
        sf.FileName = twirl
        If sf.ShowDialog = DialogResult.OK Then
            l = Matrix_x.Length
            maxm = FormNumber.Math1.Length - 1
            ReDim Preserve FormNumber.Math1(maxm + l + l)
            ReDim pot1(l + l - 1)
            pot2 = Nothing
            ji = maxm
            For i = 0 To l - 1
                ji += 1
                FormNumber.Math1(ji) = Matrix_x(i)
                pot1(ji - maxm - 1) = ji
                ji += 1
                FormNumber.Math1(ji) = Matrix_y(i)
                pot1(ji - maxm - 1) = ji
            Next
            twirl = sf.FileName.ToLower
            If twirl.EndsWith(".xls") Then
                FormNumber.SaveAsExcelFile(sf.FileName, pot1, pot2, pot2)
            Else
                FormNumber.Run_Function.Txt_Write(sf.FileName, pot1, pot2, pot2)
            End If

            ReDim Preserve FormNumber.Math1(maxm)
            GotoFileAndSelectFile(sf.FileName)
        End If
    End Sub

    ''' <summary>
    ''' In the resize zone, a press chooses width or height resizing depending on whether the cursor
    ''' is at the right edge, and records the start point. A left press also stores the form size in
    ''' PMove for MouseUp, plus the cursor and form positions for a Ctrl-drag; other buttons end any
    ''' drag.
    ''' </summary>
    Private Sub RichTextBox_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox_Plot.MouseDown
        If sender.Cursor = Cursors.SizeAll Then

            If sender.PointToClient(Cursor.Position).X + 7 > Me.Width Then
                sender.Cursor = Cursors.SizeWE
            Else
                sender.Cursor = Cursors.SizeNS
            End If
            CursorPoint = Cursor.Position
            OldPoint = CursorPoint
        End If
        If e.Button = MouseButtons.Left Then
            PMove.X = Me.Width
            PMove.Y = Me.Height
            MouseLeftDown = True
            MouseLocation = Cursor.Position
            Melocation.X = Me.Left
            Melocation.Y = Me.Top

            If CtrlDown Then
                Me.Cursor = Cursors.SizeAll
            End If
        Else
            PMove.X = 0
            If CtrlDown And MouseLeftDown Then
                Me.Cursor = Cursors.Default
            End If

            MouseLeftDown = False
        End If
    End Sub
    ''' <summary>
    ''' CursorPoint is the cursor at the last applied resize step and OldPoint is where the resize
    ''' press happened. PMove is the form size at a left press, with an X of 0 meaning no size check
    ''' on release.
    ''' </summary>
    Private CursorPoint, OldPoint, PMove As Point
    Private OldCursor As Cursor

    ''' <summary>
    ''' After an edge drag, the chart is redrawn if the cursor moved, and the cursor returns to
    ''' SizeAll. A form size that differs from the one stored at the left press also triggers a
    ''' redraw.
    ''' </summary>
    Private Sub RichTextBox_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox_Plot.MouseUp
        If sender.Cursor = Cursors.SizeNS Or sender.Cursor = Cursors.SizeWE Then
            If OldPoint <> CursorPoint Then
                Plot()
            End If
            sender.Cursor = Cursors.SizeAll
        Else
            If CtrlDown And CtrlDown Then
                Me.Cursor = Cursors.Default
            End If

            MouseLeftDown = False
        End If
        If PMove.X <> 0 AndAlso (PMove.X <> Me.Width Or PMove.Y <> Me.Height) Then
            Plot()
        End If
    End Sub

    Private Sub PictureBox_Plot_MouseLeave(sender As Object, e As EventArgs) Handles PictureBox_Plot.MouseLeave
        Me.Cursor = Cursors.Default
        IsInPic = False
    End Sub

    ''' <summary>
    ''' Sets where the vertical axis crosses, as an x data value, and enables its default item.
    ''' </summary>
    Private Sub 设置ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 设置ToolStripMenuItem1.Click
        SetPosition("设置X轴的值", 默认ToolStripMenuItem1, Axis_Y_Position, Axis_Y_PositionIsDefault)
    End Sub

    ''' <summary>
    ''' a and Ish are ByRef, so they write straight to the fields passed in. h is the matching
    ''' default item, enabled so the user can return to the default position. Empty input does
    ''' nothing, and non-numeric input shows a message.
    ''' </summary>
    Private Sub SetPosition(dispcont As String, ByRef h As Object, ByRef a As Double, ByRef Ish As Boolean)
        Dim wasTopMost As Boolean = Me.TopMost
        Me.TopMost = False
        Dim s As String
        s = InputBoxStr(dispcont, "设置值", a.ToString, Me.Font)
        s = s.Replace(" ", "")
        If s <> "" Then
            Dim ja As Double
            Try
                ja = CDbl(s)
            Catch ex As Exception
                MessageBox.Show("输入数据有误", "出错")
                Me.TopMost = wasTopMost
                Exit Sub
            End Try
            a = ja
            h.Enabled = True
            Ish = False
            Plot()
        End If
        Me.TopMost = wasTopMost
    End Sub

    ''' <summary>
    ''' Sets where the horizontal axis crosses, as a y data value.
    ''' </summary>
    Private Sub 设置ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 设置ToolStripMenuItem.Click
        SetPosition("设置Y轴的值", 默认ToolStripMenuItem, Axis_X_Position, Axis_X_PositionIsDefault)
    End Sub

    ''' <summary>
    ''' Returns the vertical axis to the first x tick. The item disables itself until a position is
    ''' set again.
    ''' </summary>
    Private Sub 默认ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 默认ToolStripMenuItem1.Click
        Axis_Y_PositionIsDefault = True
        默认ToolStripMenuItem1.Enabled = False
        Plot()
    End Sub

    ''' <summary>
    ''' Returns the horizontal axis to the first y tick, disabling the item in the same way.
    ''' </summary>
    Private Sub 默认ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 默认ToolStripMenuItem.Click
        Axis_X_PositionIsDefault = True
        默认ToolStripMenuItem.Enabled = False
        Plot()
    End Sub

    ''' <summary>
    ''' Changes the background of the plot area only.
    ''' </summary>
    Private Sub 内景ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 内景ToolStripMenuItem.Click
        Dim clo As New ColorDialog
        clo.Color = BackColorIn_Plot
        If clo.ShowDialog = DialogResult.OK Then
            BackColorIn_Plot = clo.Color
            Plot()
        End If
    End Sub

    ''' <summary>
    ''' Changes the background around the plot area.
    ''' </summary>
    Private Sub 外景ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 外景ToolStripMenuItem.Click
        Dim clo As New ColorDialog
        clo.Color = BackColorOut_Plot
        If clo.ShowDialog = DialogResult.OK Then
            BackColorOut_Plot = clo.Color
            Plot()
        End If
    End Sub


    ''' <summary>
    ''' Redraws only when at least one background isn't already transparent.
    ''' </summary>
    Private Sub 透明ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 透明ToolStripMenuItem.Click
        If BackColorIn_Plot <> Color.Transparent Or BackColorOut_Plot <> Color.Transparent Then
            BackColorIn_Plot = Color.Transparent
            BackColorOut_Plot = Color.Transparent
            Plot()
        End If
    End Sub

    ''' <summary>
    ''' Applies one colour to both backgrounds, starting the dialog from the plot-area colour.
    ''' </summary>
    Private Sub ToolStripMenuItem7_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem7.Click
        Dim clo As New ColorDialog
        clo.Color = BackColorIn_Plot
        If clo.ShowDialog = DialogResult.OK Then
            BackColorIn_Plot = clo.Color
            BackColorOut_Plot = clo.Color
            Plot()
        End If
    End Sub

    Private Sub PictureBox_Plot_MouseEnter(sender As Object, e As EventArgs) Handles PictureBox_Plot.MouseEnter
        IsInPic = True
    End Sub

    ''' <summary>
    ''' Any key release clears the Ctrl state and restores the cursor if a Ctrl-drag was under way.
    ''' </summary>
    Private Sub FormPlot_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        If MouseLeftDown And CtrlDown Then
            Me.Cursor = Cursors.Default
        End If
        CtrlDown = False
    End Sub

    Private Sub FormPlot_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Ctrl sets the Ctrl state, and any other key clears it. The form sees keys first
        ' because KeyPreview is set.
        If e.KeyValue = Keys.ControlKey Then
            CtrlDown = True
            ' Taking the reference here lets a left drag already in progress move the form from
            ' the point where Ctrl went down.
            MouseLocation = Cursor.Position
            Melocation.X = Me.Left
            Melocation.Y = Me.Top
            If MouseLeftDown Then
                Me.Cursor = Cursors.SizeAll
            End If
        Else
            If MouseLeftDown And CtrlDown Then
                Me.Cursor = Cursors.Default
            End If
            CtrlDown = False
        End If
    End Sub
End Class
