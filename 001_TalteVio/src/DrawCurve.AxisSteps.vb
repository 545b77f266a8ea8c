' The partial DrawCurve control draws the legend bitmap, works out axis ranges and label steps
' from the curve data, and turns axis values into label text. GetMaxMinStep, or XNotSame when
' curves have their own X arrays, collects each curve's extremes through GetMaxMin on each line.
' It passes them to GetStep, which widens the range outward to whole units, and then to
' ResetRange, which applies manual starts and steps. A manual value below -1E100 counts as not
' set. GetFormatStr chooses between FormatTime, which reads x as a day count, and GetValueStr,
' which formats by DispN.
Imports System.Drawing.Drawing2D

Partial Public Class DrawCurve
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' 绘制图例
    ''' </summary>
    Public Sub DrawLabel()
        ' Works in two passes. The first pass counts the visible legend entries in j and finds the
        ' widest name in W. Bit_Label is then recreated with one row per entry, and the second
        ' pass draws each row: a sample line with its marker on the left and the name to its
        ' right.
        Dim k As Integer, W As Integer, H As Integer, Y As Integer, X As Integer, j As Integer
        Dim Gx As Graphics, line As ClassLine, v As SizeF = New SizeF(0, 0)
        Gx = Graphics.FromImage(Bit_Label)
        With Gx
            .CompositingQuality = CompositingQuality.HighQuality
            .InterpolationMode = InterpolationMode.HighQualityBilinear
            .SmoothingMode = SmoothingMode.HighQuality
        End With
        W = 0
        ' When DrawType is 0 and all curves share X, Lines(0) is skipped, so it gets no legend
        ' row; the same test sets the start index again for the drawing pass.
        If Me.DrawType = 0 AndAlso Me.X_IsSame Then
            k = 1
        Else
            k = 0
        End If
        j = 0
        Do While k <= Lines.Length - 1
            line = Lines(k)
            If line.IsShowLine Or line.IsShowDataPoint Then
                j += 1
                If line.Name <> "" Then
                    ' MeasureString returns a float width; assigning it to the Integer W rounds it
                    ' to whole pixels.
                    v = Gx.MeasureString(line.Name, Me.LabelFont)
                    If v.Width > W Then W = v.Width
                End If
            End If
            k += 1
        Loop
        ' With no visible entry the bitmap shrinks to 1x1, so callers still get a valid image to
        ' draw.
        If j = 0 Then
            Gx.Dispose()
            Bit_Label.Dispose()
            Bit_Label = New Bitmap(1, 1)
            Exit Sub
        End If
        ' Row height is the last measured name's height plus 4 pixels of spacing, or 20 pixels if
        ' no visible entry had a name. Example: a text height of 13 gives H = 17, so three entries
        ' need a bitmap 51 pixels tall.
        If v.Height <> 0 Then
            H = v.Height + 4
        Else
            H = 20
        End If
        ' Adds the sample line length plus 6 pixels: a 3-pixel gap before the text, which is drawn
        ' at LabelLineLong + 3, and a 3-pixel margin after it.
        W += Me.LabelLineLong + 6
        k = j * H
        ' Y is the vertical centre of the current row, where the sample line and marker go. X is
        ' reused as the top of the row for the text and starts 2 pixels down.
        Y = H / 2
        Gx.Dispose()
        Bit_Label.Dispose()
        ' k now holds the total height, j rows of H pixels.
        Bit_Label = New Bitmap(W, k)
        Gx = Graphics.FromImage(Bit_Label)
        With Gx
            .CompositingQuality = CompositingQuality.HighQuality
            .InterpolationMode = InterpolationMode.HighQualityBilinear
            .SmoothingMode = SmoothingMode.HighQuality
            .Clear(LabelBackColor)
        End With

        Dim PosY As Integer, j1 As Integer
        If Me.DrawType = 0 AndAlso Me.X_IsSame Then
            j = 1
        Else
            j = 0
        End If
        X = 2
        Do While j < Lines.Length
            line = Lines(j)
            If line.IsShowLine Then
                Gx.DrawLine(line.Pen, 0, Y, Me.LabelLineLong, Y)
                If line.IsShowDataPoint Then
                    ' Markers are centred on the middle of the sample line. PosY is half the
                    ' marker size, so a box or ellipse spans DataPoint_Size pixels around (j1, Y).
                    j1 = Me.LabelLineLong \ 2
                    PosY = line.DataPoint_Size / 2
                    Select Case line.DataPoint_IsFill '绘制数据点
                        Case True
                            Select Case line.DataPoint_Type
                                Case 0 '矩形
                                    Gx.FillRectangle(line.DataPoint_FillColor, j1 - PosY, Y - PosY, line.DataPoint_Size, line.DataPoint_Size)
                                Case 1 '圆形
                                    Gx.FillEllipse(line.DataPoint_FillColor, j1 - PosY, Y - PosY, line.DataPoint_Size, line.DataPoint_Size)
                                Case 2 '菱形
                                    ' The diamond's half-diagonal is widened 1.4 times. Example:
                                    ' size 8 gives PosY 4, then 5.6, which is stored as 6 in the
                                    ' Integer.
                                    PosY = PosY * 1.4
                                    Dim pt(3) As Point
                                    pt(0).X = j1 - PosY
                                    pt(0).Y = Y
                                    pt(1).X = j1
                                    pt(1).Y = Y + PosY
                                    pt(2).X = j1 + PosY
                                    pt(2).Y = Y
                                    pt(3).X = j1
                                    pt(3).Y = Y - PosY
                                    Gx.FillPolygon(line.DataPoint_FillColor, pt)
                                Case 3 '正三角
                                    ' Two corners lie on the Y - PosY row and the apex on the Y +
                                    ' PosY row; the next case swaps these rows.
                                    Dim pt(2) As Point
                                    pt(0).X = j1 - PosY
                                    pt(0).Y = Y - PosY
                                    pt(1).X = j1 + PosY
                                    pt(1).Y = pt(0).Y
                                    pt(2).X = j1
                                    pt(2).Y = Y + PosY
                                    Gx.FillPolygon(line.DataPoint_FillColor, pt)
                                Case 4 '倒三角
                                    Dim pt(2) As Point
                                    pt(0).X = j1 - PosY
                                    pt(0).Y = Y + PosY
                                    pt(1).X = j1 + PosY
                                    pt(1).Y = pt(0).Y
                                    pt(2).X = j1
                                    pt(2).Y = Y - PosY
                                    Gx.FillPolygon(line.DataPoint_FillColor, pt)
                            End Select
                        ' The outline branch uses the same coordinates as the filled branch, but
                        ' strokes each shape with DataPoint_Pen instead of filling it.
                        Case False
                            Select Case line.DataPoint_Type
                                Case 0 '矩形
                                    Gx.DrawRectangle(line.DataPoint_Pen, j1 - PosY, Y - PosY, line.DataPoint_Size, line.DataPoint_Size)
                                Case 1 '圆形
                                    Gx.DrawEllipse(line.DataPoint_Pen, j1 - PosY, Y - PosY, line.DataPoint_Size, line.DataPoint_Size)
                                Case 2 '菱形
                                    PosY = PosY * 1.4
                                    Dim pt(3) As Point
                                    pt(0).X = j1 - PosY
                                    pt(0).Y = Y
                                    pt(1).X = j1
                                    pt(1).Y = Y + PosY
                                    pt(2).X = j1 + PosY
                                    pt(2).Y = Y
                                    pt(3).X = j1
                                    pt(3).Y = Y - PosY
                                    Gx.DrawPolygon(line.DataPoint_Pen, pt)
                                Case 3 '正三角
                                    Dim pt(2) As Point
                                    pt(0).X = j1 - PosY
                                    pt(0).Y = Y - PosY
                                    pt(1).X = j1 + PosY
                                    pt(1).Y = pt(0).Y
                                    pt(2).X = j1
                                    pt(2).Y = Y + PosY
                                    Gx.DrawPolygon(line.DataPoint_Pen, pt)
                                Case 4 '倒三角
                                    Dim pt(2) As Point
                                    pt(0).X = j1 - PosY
                                    pt(0).Y = Y + PosY
                                    pt(1).X = j1 + PosY
                                    pt(1).Y = pt(0).Y
                                    pt(2).X = j1
                                    pt(2).Y = Y - PosY
                                    Gx.DrawPolygon(line.DataPoint_Pen, pt)
                            End Select
                    End Select
                End If
                ' The text's top edge sits at X, which stays 2 pixels above the row top used for
                ' Y, and it starts 3 pixels right of the sample line.
                If line.Name <> "" Then Gx.DrawString(line.Name, Me.LabelFont, Me.LabelTextColor, Me.LabelLineLong + 3, X)
                ' Row positions advance only for entries drawn in this pass.
                X += H
                Y += H
            End If
            j += 1
        Loop
        Gx.Save()
        Gx.Dispose()
    End Sub

    ''' <summary>
    ''' 根据数据类型V，获取整形数，于双精度型之间的星二个，长整形范围在 -9223372036854775808 到 9223372036854775807
    ''' </summary>
    ''' <param name="v"></param>
    ''' <returns></returns>
    Private Function GetLong(v As Double) As Double
        ' Values below 9E18 in magnitude are rounded to the nearest whole number through Int64;
        ' CLng rounds halves to even, so 2.5 becomes 2. Larger values would overflow Int64, so
        ' they are returned unchanged. Either way the result stays a Double.
        If Math.Abs(v) < 9.0E+18 Then
            Return CLng(v)
        Else
            Return v
        End If
    End Function

    ''' <summary>
    ''' 根据输入的数据预留范围 最大值Max和最小值Min，计算出自动的步长和标注的起始值和结束值
    ''' </summary>
    ''' <param name="Max"></param>
    ''' <param name="Min"></param>
    ''' <param name="StartV"></param>
    ''' <param name="StepV"></param>
    Public Sub GetStep(ByRef Max As Double, ByRef Min As Double, ByRef StartV As Double, ByRef StepV As Double)
        ' All four arguments are ByRef. Max and Min come back widened to whole multiples of the
        ' chosen unit, StartV equals the new Min, and StepV is the distance between labels.
        Const E32 As Double = 1.0E-32
        Dim R As Double = Max - Min, v1 As Int64, Num As Int32, u As Double, i As Int16 = 0, v As Double, X As UInt16
        ' A range below 1E-32 is treated as a single value and handled in three cases: zero, a
        ' magnitude below 0.6, or any other value.
        If R < E32 Then                                             'Max和Min相等
            If Math.Abs(Max) < E32 Then '它们都为0
                Max = 1
                Min = 0
                StepV = 0.2
                StartV = Min
            ElseIf Math.Abs(Max) < 0.6 Then '都在0.1到0.5以内
                If Math.Abs(Max) > Math.Abs(Min) Then R = Math.Abs(Max) Else R = Math.Abs(Min)
                X = 0
                ' R is multiplied by ten until it reaches 66, and X counts the shifts, so u =
                ' 10^-X is the digit unit. Example: 0.35 becomes 3.5, 35 and then 350, so X = 3
                ' and u = 0.001. X is then reused to hold the rounded R.
                Do While R < 66
                    X += 1
                    R *= 10
                Loop
                u = 1 / 10 ^ X
                X = R '取整数
                If X < 9 Then '此时X只可能是1到8
                    StepV = u
                ElseIf X < 20 Then '此时X只可能是在9到19
                    StepV = 2 * u
                ElseIf X < 30 Then '此时X只可能是在20到29
                    StepV = 3 * u
                ElseIf X < 40 Then '此时X只可能是在30到39
                    StepV = 4 * u
                ElseIf X < 50 Then '此时X只可能是在40到49
                    StepV = 5 * u
                Else
                    StepV = 6 * u
                End If
                ' Min is rounded to a multiple of u and then lowered until it is not above Min.
                ' Max is rounded and then raised until it is strictly above Max, so the range
                ' always ends up with a positive width.
                R = u * GetLong(Min / u)
                Do While R > Min
                    R -= u
                Loop
                Min = R
                StartV = Min
                R = u * GetLong(Max / u)
                Do While R <= Max
                    R += u
                Loop
                Max = R
            Else
                ' Min is rounded to a whole number and the range becomes that number plus or minus
                ' 1, split into two steps. Example: 7.3 gives Min 6, Max 8 and StepV 1.
                v = GetLong(Min)
                Min = v - 1
                Max = v + 1
                StartV = Min
                ' Above about 9E18, adding 1 is lost to Double precision, so Max can equal Min;
                ' the step then falls back to the sum of the two magnitudes.
                If Max - Min < 0.00000001 Then
                    StepV = Math.Abs(Max) + Math.Abs(Min)
                Else
                    StepV = (Max - Min) / 2   '步长
                End If
            End If
        Else
            ' A non-zero range is scaled by powers of ten into the 6 to 66 band, and i records the
            ' exponent. Example: Max 537 and Min 12 give R = 525, which scales to 52.5 with i = 1.
            Do While R > 66
                i += 1
                R /= 10 ' R 一定 小于 66，大于等于 6.6
            Loop
            Do While R < 6
                i -= 1
                R *= 10 ' R 一定 小于 66，大于等于 6.6
            Loop
            ' The rounded scaled range picks how many units of 10^i make one step, so wider ranges
            ' get larger steps. In the example, 52.5 rounds to 52, which gives Num = 10.
            v1 = R '取整数  '1到9
            If v1 < 9 Then '此时可能数据分成10段
                Num = 1
            ElseIf v1 < 20 Then  '1到19，分成5段
                Num = 2
            ElseIf v1 < 30 Then  '1到29，分成3段
                Num = 3
            ElseIf v1 < 40 Then  '1到29，分成2段
                Num = 4
            ElseIf v1 < 50 Then  '1到49
                Num = 5
            Else
                Num = 10
            End If

            ' Min and Max are snapped outward to multiples of v = 10^i, not of the step. In the
            ' example, Min 12 becomes 10, Max 537 becomes 540, and StepV = 100.
            v = 10 ^ i '放大倍数
            v1 = GetLong(Min / v)       '取整数
            StartV = v1 * v     '标注从StartV开始
            Do While StartV > Min       '找到恰好小于等于数据的最小值点
                StartV -= v
            Loop
            Min = StartV '得到最小值
            v1 = GetLong(Max / v)       '取整数
            R = v1 * v          '标注到＞=R
            Do While R < Max
                R += v
            Loop
            Max = R '得到最大值   ,即在(Min,Max)区间的数据会被显示
            StepV = Num * v      '标注的步长，即每隔StepV设置一个标注
        End If
    End Sub

    ''' <summary>
    ''' X轴数据不同时横纵轴的范围
    ''' </summary>
    ''' <param name="isRef"></param>
    Private Sub XNotSame(Optional isRef As Boolean = False)
        ' Every curve adds to the X range. Each curve's Y extremes go to the left or right axis
        ' according to YAxisIsLeft, and the two Init flags record whether that side has received
        ' its first values yet.
        Dim k As Integer, LeftYIsInit As Boolean, RightYIsInit As Boolean
        ' Unless isRef is true, this exits early when all six manual axis settings are still below
        ' -1E100, meaning none has been set.
        If Not isRef AndAlso (Me.Axis_X_Start < -1.0E+100 And Me.Axis_X_Step < -1.0E+100 And Me.Axis_Y_Left_Start < -1.0E+100 And Me.Axis_Y_Left_Step < -1.0E+100 And Me.Axis_Y_Right_Start < -1.0E+100 And Me.Axis_Y_Right_Step < -1.0E+100) Then Exit Sub
        ' Lines(0) provides the first X range and the first values for one side, so Lines must
        ' hold at least one curve here.
        With Lines(0)
            ' EndIndex is set to the last X index before GetMaxMin fills Max_x, Min_x, Max_y and
            ' Min_y.
            .EndIndex = .x.Length - 1
            .GetMaxMin()
            MaxX = .Max_x
            MinX = .Min_x
            If .YAxisIsLeft Then
                LeftYIsInit = True
                MaxYLeft = .Max_y
                MinYLeft = .Min_y
            Else
                RightYIsInit = True
                MaxYRight = .Max_y
                MinYRight = .Min_y
            End If
        End With
        For k = 1 To Lines.Length - 1
            With Lines(k)
                '获取最大最小数据
                .EndIndex = .x.Length - 1
                .GetMaxMin()
                If .Max_x > MaxX Then
                    MaxX = .Max_x
                End If
                If .Min_x < MinX Then
                    MinX = .Min_x
                End If
                If .YAxisIsLeft Then
                    If LeftYIsInit Then
                        If .Max_y > MaxYLeft Then
                            MaxYLeft = .Max_y
                        End If
                        If .Min_y < MinYLeft Then
                            MinYLeft = .Min_y
                        End If
                    Else
                        LeftYIsInit = True
                        MaxYLeft = .Max_y
                        MinYLeft = .Min_y
                    End If
                Else
                    If RightYIsInit Then
                        If .Max_y > MaxYRight Then
                            MaxYRight = .Max_y
                        End If
                        If .Min_y < MinYRight Then
                            MinYRight = .Min_y
                        End If
                    Else
                        RightYIsInit = True
                        MaxYRight = .Max_y
                        MinYRight = .Min_y
                    End If
                End If
            End With
        Next
        '获取自动步长和标注的起点终点
        GetStep(MaxX, MinX, Me.X_Start, Me.X_Step)
        ' ResetRange then lets a manual Axis_X_Start or Axis_X_Step override the automatic values
        ' that GetStep produced.
        ResetRange(MinX, MaxX, Me.X_Step, Me.X_Start, Me.Axis_X_Start, Me.Axis_X_Step)
        '获取左边数据自动步长和标注的起点终点
        If LeftYIsInit Then
            GetStep(MaxYLeft, MinYLeft, Y_left_Start, Y_Left_Step)
            ResetRange(MinYLeft, MaxYLeft, Me.Y_Left_Step, Me.Y_left_Start, Me.Axis_Y_Left_Start, Me.Axis_Y_Left_Step)
            ' A side's axis is shown only if some curve is assigned to it, and any right-axis
            ' curve also switches on the double-axis mode.
            Me.IsShowLeftYAxis = True
        End If
        '获取右边数据自动步长和标注的起点终点
        If RightYIsInit Then
            GetStep(MaxYRight, MinYRight, Y_Right_Start, Y_Right_Step)
            ResetRange(MinYRight, MaxYRight, Me.Y_Right_Step, Me.Y_Right_Start, Me.Axis_Y_Right_Start, Me.Axis_Y_Right_Step)
            Me.IsShowRightYAxis = True
            Me.IsDoubleYAxis = True
        End If

    End Sub

    ''' <summary>
    ''' 计算所有曲线数据点的最大值、最小值、步长、从第一个数据到最后一个数据
    ''' </summary>
    ''' <param name="isRef"></param>
    Public Sub GetMaxMinStep(Optional isRef As Boolean = False)
        ' With a shared X, only Lines(0) supplies the X range, and Lines(1) onward supply the Y
        ' ranges.
        Dim k As Integer, LeftYIsInit As Boolean, RightYIsInit As Boolean
        If Me.X_IsSame Then
            With Lines(0)
                '获取最大最小数据
                If Me.TimeAddLong Then
                    .EndIndex = Me.TimeAddIndex - 1
                End If
                .GetMaxMin()
                MaxX = .Max_x
                MinX = .Min_x
            End With
            '获取自动步长和标注的起点终点
            GetStep(MaxX, MinX, Me.X_Start, Me.X_Step)
            ' Manual ranges are applied only when isRef is true; otherwise the automatic ranges
            ' from GetStep are kept.
            If isRef Then ResetRange(MinX, MaxX, Me.X_Step, Me.X_Start, Me.Axis_X_Start, Me.Axis_X_Step)
            For k = 1 To Lines.Length - 1
                With Lines(k)
                    '获取最大最小数据
                    If Me.TimeAddLong Then
                        .EndIndex = Me.TimeAddIndex - 1
                    End If
                    .GetMaxMin()
                    If .YAxisIsLeft Then
                        If LeftYIsInit Then
                            If .Max_y > MaxYLeft Then
                                MaxYLeft = .Max_y
                            End If
                            If .Min_y < MinYLeft Then
                                MinYLeft = .Min_y
                            End If
                        Else
                            MaxYLeft = .Max_y
                            MinYLeft = .Min_y
                            LeftYIsInit = True
                        End If
                    Else
                        If RightYIsInit Then
                            If .Max_y > MaxYRight Then
                                MaxYRight = .Max_y
                            End If
                            If .Min_y < MinYRight Then
                                MinYRight = .Min_y
                            End If
                        Else
                            MaxYRight = .Max_y
                            MinYRight = .Min_y
                            RightYIsInit = True
                        End If
                    End If
                End With
            Next
            '获取左边数据自动步长和标注的起点终点
            GetStep(MaxYLeft, MinYLeft, Y_left_Start, Y_Left_Step)
            If isRef Then ResetRange(MinYLeft, MaxYLeft, Me.Y_Left_Step, Me.Y_left_Start, Me.Axis_Y_Left_Start, Me.Axis_Y_Left_Step)

            ' Right-side extremes are collected in every case, but the right axis gets a step and
            ' range only when IsDoubleYAxis is true.
            If IsDoubleYAxis Then
                '获取右边数据自动步长和标注的起点终点
                GetStep(MaxYRight, MinYRight, Y_Right_Start, Y_Right_Step)
                If isRef Then ResetRange(MinYRight, MaxYRight, Me.Y_Right_Step, Me.Y_Right_Start, Me.Axis_Y_Right_Start, Me.Axis_Y_Right_Step)
            End If
        Else
            ' With separate X arrays nothing is computed unless isRef is true, and then XNotSame
            ' is called with isRef so it skips its early exit.
            If isRef Then XNotSame(True)
        End If
    End Sub

    ''' <summary>
    ''' 根据手工设置的范围，修改最大最小值
    ''' </summary>
    ''' <param name="vMin"></param>
    ''' <param name="vMax"></param>
    ''' <param name="vStep"></param>
    ''' <param name="vStart"></param>
    ''' <param name="refStart"></param>
    ''' <param name="refStep"></param>
    Private Sub ResetRange(ByRef vMin As Double, ByRef vMax As Double, ByRef vStep As Double, ByRef vStart As Double, refStart As Double, ByRef refStep As Double)
        ' A value below -1E100 marks a manual setting as unset. A manual step that is set replaces
        ' vStep.
        If refStep > -1.0E+100 Then
            vStep = refStep
        End If
        If refStart < -1.0E+100 Then
            ' With no manual start but a manual step, vMax is capped at ten steps past vStart.
            ' Example: vStart 0, refStep 5 and vMax 80 give vMax 50.
            If Not (refStep < -1.0E+100) AndAlso vStart + 10 * refStep < vMax Then
                vMax = vStart + 10 * refStep
            End If
        Else
            ' A manual start becomes the new minimum, and vMax is clamped to between four and ten
            ' steps past it. Example: start 100, step 20 and vMax 110 give vMax 180.
            vStart = refStart
            vMin = vStart
            If vMax < vStart + 4 * vStep Then
                vMax = vStart + 4 * vStep
            ElseIf vMax > vStart + 10 * vStep Then
                vMax = vStart + 10 * vStep
            End If
        End If
    End Sub

    ''' <summary>
    ''' 根据时间格式，获取X轴坐标的某个点的文本
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="Type"></param>
    ''' <returns></returns>
    Private Function GetFormatStr(x As Double, Type As Byte) As String
        ' Type 0 formats the value as a plain number; any other Type is read as a time format
        ' code.
        If Type <> 0 Then Return FormatTime(x, Type)
        Return GetValueStr(x)
    End Function
    ''' <summary>
    ''' 对输入的数据值，获取当前时间带格式的字符
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="Type"></param>
    ''' <returns></returns>
    Private Function FormatTime(x As Double, ByRef Type As Byte) As String

        Dim Y As Integer, M As Integer, D As Integer, H As Integer, Mi As Integer, Sec As Integer
        ' x is a count of days. Values outside 1 to 2958465 show ***, and an unknown Type code
        ' returns an empty string.
        If x < 1 Or x > 2958465 Then Return "***"
        Select Case Type
            Case 1  '时分秒
                FormatTime_Hour(x, H, Mi, Sec)
                ' FormatTime_Hour returns hours, minutes and seconds into H, Mi and Sec, so this
                ' prints hour:minute:second without zero padding, such as 9:5:3.
                Return H.ToString & ":" & Mi.ToString & ":" & Sec.ToString
            Case 2  '分秒
                FormatTime_Hour(x, H, Mi, Sec)
                Return Mi.ToString & ":" & Sec.ToString
            Case 3  '年月日
                ' Year, month and day come only from the whole-day part of x; the hour part comes
                ' from the fraction.
                FormatTime_Year(x, Y, M, D)
                Return Y.ToString & "/" & M.ToString & "/" & D.ToString
            Case 4  '月日
                FormatTime_Year(x, Y, M, D)
                Return M.ToString & "/" & D.ToString
            Case 5  '日时分
                FormatTime_Year(x, Y, M, D)
                FormatTime_Hour(x, H, Mi, Sec)
                Return D.ToString & " " & H.ToString & ":" & Mi.ToString
            Case 6  '月日时分
                FormatTime_Year(x, Y, M, D)
                FormatTime_Hour(x, H, Mi, Sec)
                Return M.ToString & "/" & D.ToString & " " & H.ToString & ":" & Mi.ToString
            Case 7  '年月日时分秒
                FormatTime_Year(x, Y, M, D)
                FormatTime_Hour(x, H, Mi, Sec)
                Return Y.ToString & "/" & M.ToString & "/" & D.ToString & " " & H.ToString & ":" & Mi.ToString
            Case 8 '年月
                FormatTime_Year(x, Y, M, D)
                Return Y.ToString & "/" & M.ToString
        End Select
        Return ""

    End Function

    ''' <summary>
    ''' 将小数天数转化换算为时分秒格式
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="H"></param>
    ''' <param name="M"></param>
    ''' <param name="S"></param>
    Private Sub FormatTime_Hour(x As Double, ByRef H As Integer, ByRef M As Integer, ByRef S As Integer)
        Dim v As Double
        ' Assigning a Double to an Integer rounds it, so stepping back by one when the result
        ' overshoots gives the floor. Example: x = 3.75 rounds to 4, steps back to 3, and the
        ' fraction 0.75 becomes 18 hours.
        H = x            '整数天数
        If H > x Then H -= 1
        v = (x - H) * 24 '小数换算为小时， 大于等于0小于24
        H = v       '获取包含的整数
        If H > v Then H -= 1
        v = (v - H) * 60 '小数换算为分
        M = v       '获取包含的整数
        If M > v Then M -= 1
        v = (v - M) * 60 '小数换算为秒 
        S = v       '获取包含的整数
        ' Seconds are rounded, so a value stored just below a whole minute carries on, as in
        ' 9:59:59.9999 giving 10:0:0.
        If S = 60 Then S = 0 : M += 1
        If M = 60 Then M = 0 : H += 1
    End Sub

    ''' <summary>
    ''' 将小数天数转化换算为年月日格式
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="Y"></param>
    ''' <param name="M"></param>
    ''' <param name="D"></param>
    Private Sub FormatTime_Year(x As Double, ByRef Y As Integer, ByRef M As Integer, ByRef D As Integer)
        Dim v1 As Integer, v2 As Integer
        ' Day 1 counts as the start of 1900. Whole blocks of 1461 days are removed first, and each
        ' block begins with a 366-day year. Example: x = 400 gives v2 = 0, then 34 days into 1901,
        ' which is February 3.
        v1 = x            '整数天数
        If v1 > x Then v1 -= 1
        v2 = (v1 - 1) \ 1461 '每四年出现1461天
        Y = 1900 + v2 * 4
        v1 -= 1461 * v2
        If v1 > 366 Then
            v1 -= 366 '减去闰年的第一年
            Y += 1
            Do While v1 > 365 '其余3年
                v1 -= 365
                Y += 1
            Loop
        End If
        If v1 <= 31 Then
            M = 1
            D = v1
            Exit Sub
        End If
        v1 -= 31
        If v1 <= 28 Then
            M = 2
            D = v1
            Exit Sub
        End If
        ' Only years divisible by four get a February 29; other years move straight on to March.
        If Y Mod 4 = 0 Then '是否闰年
            If v1 = 29 Then
                M = 2
                D = v1
                Exit Sub
            Else
                v1 -= 29
            End If
        Else
            v1 -= 28
        End If
        If v1 <= 31 Then
            M = 3
            D = v1
            Exit Sub
        End If
        v1 -= 31
        If v1 <= 30 Then
            M = 4
            D = v1
            Exit Sub
        End If
        v1 -= 30
        If v1 <= 31 Then
            M = 5
            D = v1
            Exit Sub
        End If
        v1 -= 31
        If v1 <= 30 Then
            M = 6
            D = v1
            Exit Sub
        End If
        v1 -= 30
        If v1 <= 31 Then
            M = 7
            D = v1
            Exit Sub
        End If
        v1 -= 31
        If v1 <= 31 Then
            M = 8
            D = v1
            Exit Sub
        End If
        v1 -= 31
        If v1 <= 30 Then
            M = 9
            D = v1
            Exit Sub
        End If
        v1 -= 30
        If v1 <= 31 Then
            M = 10
            D = v1
            Exit Sub
        End If
        v1 -= 31
        If v1 <= 30 Then
            M = 11
            D = v1
            Exit Sub
        End If
        ' Whatever remains after November falls in December.
        M = 12
        D = v1 - 30
    End Sub

    ''' <summary>
    ''' 获取数据的带N位的显示字符
    ''' </summary>
    ''' <param name="x"></param>
    ''' <returns></returns>
    Private Function GetValueStr(x As Double) As String
        ' With DispN 0, values show as whole numbers: 0 below a magnitude of 1, rounded below
        ' 1000, with a thousands comma below a million, and in E notation above that. A non-zero
        ' DispN limits the digits after the point.
        Dim X1 As Double = Math.Abs(x), P As Double, Y As Integer = 0, s As String, d As String
        If Me.DispN = 0 Then '如果为Step模式
            If X1 < 1 Then Return "0"
            If X1 < 1000 Then Return CInt(x).ToString
            If X1 < 1000000 Then
DrawTimeLine_1:
                ' Y is the floor of the magnitude, and the part below 1000 is zero-padded to three
                ' digits. Example: 12045.7 gives Y = 12045, which shows as 12,045.
                Y = X1
                If Y > X1 Then Y -= 1
                s = (Y Mod 1000).ToString
                s = New String("0"c, (3 - s.Length)) & s
                If x < 0 Then
                    Return "-" & (Y \ 1000).ToString & "," & s
                Else
                    Return (Y \ 1000).ToString & "," & s
                End If
            Else '超过一百万，采用科学计数法
DrawTimeLine_3:
                ' X1 is divided down until it is below 10, and P tracks the divisor, so x / P is
                ' the mantissa cut to four characters. Example: 2500000 shows as 2.5E6.
                X1 /= 1000000
                P = 1000000
                Y = 6
                Do While X1 >= 10
                    X1 /= 10
                    P *= 10
                    Y += 1
                Loop
                s = (x / P).ToString
                If s.Length > 4 Then
                    s = Mid(s, 1, 4)
                End If
                Return s & "E" & Y.ToString
            End If
        Else
            If X1 <= 1.0E-80 Then Return "0"
            ' With DispN set, large magnitudes jump to the same formatting code used when DispN is
            ' 0.
            If X1 > 1000000 Then GoTo DrawTimeLine_3
            If X1 > 1000 Then GoTo DrawTimeLine_1
            ' From about 1 up to 1000, the text form is cut to DispN digits after the point
            ' without rounding. Example: 3.14159 with DispN 2 gives 3.14.
            If X1 >= 0.999999999999 Then
                s = x.ToString
                Y = s.IndexOf(".")
                If Y = -1 Then Return s
                d = Mid(s, Y + 2, s.Length - Y - 1)
                If d.Length >= Me.DispN Then
                    s = Mid(s, 1, Y + 1)
                    s &= Mid(d, 1, Me.DispN)
                End If
                Return s
            Else
                ' Below 1, the digits after the leading 0. or -0. are counted. If they fit within
                ' DispN the text is used as is; otherwise the value is shown in E notation.
                s = x.ToString
                If x < 0 Then
                    d = Mid(s, 4, s.Length - 3)
                Else
                    d = Mid(s, 3, s.Length - 2)
                End If
                If d.Length <= Me.DispN Then Return s
                Y = -1
                ' The loop stops once there are two digits before the point, so CInt(x) / 10 keeps
                ' one decimal. Example: 0.0034567 with DispN 3 gives x = 34.567, which rounds to
                ' 35 and shows as 3.5E-3.
                Do While X1 < 10
                    Y += 1
                    X1 *= 10
                    x *= 10
                Loop
                s = (CInt(x) / 10).ToString & "E-" & Y.ToString
                Return s
            End If
        End If
    End Function

End Class
