' Provides form commands that turn named workspace values into results on screen: it matches two
' point clouds, converts a variable into another kind of value, draws shapes onto a stored image
' or Graphics, and creates a Graphics object. Each command looks up its arguments by name with
' GetMathIndex, GetObjIndex or GetSymIndex, and uses the index to read Math1, ObjVar_ or
' SymValue_. Bad input is reported through DispContant, results go out through ShowMatrix,
' ShowObject or DispSymVector, and the drawing command reports 1 or 0 through ObjSetFlag. Any pen,
' brush or Graphics the drawing command creates for itself is disposed before it returns.
Imports MathSword.ModuleFun

Partial Public Class FormNumber
    Inherits Form

#Region "定义一个运算类"
#End Region




#Region "待开发函数"


    ''' <summary>
    ''' Runs point-cloud matching of the source cloud onto the target cloud. It shows the rotation
    ''' in output slot 0, the translation in slot 1, and the scale in slot 2 when scaling is
    ''' enabled. Each optional argument left empty falls back to a built-in default.
    ''' </summary>
    Private Sub PointCloud_ICP(target As String, source As String, maxDist As String _
                               , IterN As String, medianFactor As String, stopError As String _
                               , isScale As String)
        '' 求点云匹配
        Dim index As Integer
        ' The target must name a matrix variable. The err1 label sits inside this block, so the
        ' later size check can jump back here to report the first argument and return.
        index = GetMathIndex(target)
        If index = -1 Then
err1:
            DispContant("第1个参数有误", False)
            Return
        End If
        Dim mat1 As Matrix = Math1(index)
        ' Each cloud needs at least 3 points and at least 3 values per point. For example, a
        ' matrix with m = 4 needs K1.Length of at least 12.
        If mat1.m < 3 Or mat1.K1.Length < mat1.m * 3 Then GoTo err1
        index = GetMathIndex(source)
        If index = -1 Then
err2:
            DispContant("第2个参数有误", False)
            Return
        End If
        Dim mat2 As Matrix = Math1(index)
        ' The same size rule applies to the source cloud, and a failure jumps back to err2 to
        ' report the second argument.
        If mat2.m < 3 Or mat2.K1.Length < mat2.m * 3 Then GoTo err2

        ' Every numeric option is first passed through getSymMatrix, so an option can be given as
        ' a name that resolves to a value as well as a literal.
        maxDist = getSymMatrix(maxDist)
        IterN = getSymMatrix(IterN)
        medianFactor = getSymMatrix(medianFactor)
        stopError = getSymMatrix(stopError)
        isScale = getSymMatrix(isScale)

        Dim MaxDist_ As Double, IterN_ As Integer
        Dim error_ As Double, medianFactor_ As Double
        ' The distance limit is kept squared. Entering 16 gives 16 × 16 = 256, which equals the
        ' default. Text that does not parse leaves 0 from TryParse, and 0 squared stays 0.
        If maxDist = "" Then
            MaxDist_ = 256
        Else
            Double.TryParse(maxDist, MaxDist_)
            MaxDist_ = MaxDist_ * MaxDist_
        End If
        ' With no iteration count the default is 16. Text that does not parse gives 0.
        If IterN = "" Then
            IterN_ = 16
        Else
            Integer.TryParse(IterN, IterN_)
        End If
        If stopError = "" Then
            error_ = 0.01
        Else
            Double.TryParse(stopError, error_)
        End If
        ' The median factor defaults to 3. A negative entry is made positive, so -2 becomes 2.
        If medianFactor = "" Then
            medianFactor_ = 3
        Else
            Double.TryParse(medianFactor, medianFactor_)
            medianFactor_ = Math.Abs(medianFactor_)
        End If

        Dim isScale_ As Boolean
        If isScale = "" Then
            isScale_ = True
        Else
            ' The preset 1 does not survive a failed parse, because Integer.TryParse writes 0 on
            ' failure. Non-numeric text therefore turns scaling off, and only a parsed nonzero
            ' integer turns it on.
            index = 1
            Integer.TryParse(isScale, index)
            isScale_ = index <> 0
        End If

        ' Rotation starts as the 3×3 identity, translation as zeros and scale as 1. The results
        ' shown after the call are read back from these same variables.
        Dim Rotation(2, 2) As Double, beita(2) As Double, pyScale As Double
        Rotation(0, 0) = 1
        Rotation(1, 1) = 1
        Rotation(2, 2) = 1
        pyScale = 1
        Run_Function.PointCloud_ICP(mat1.K1, mat2.K1, IterN_, MaxDist_ _
                                    , medianFactor_, error_, isScale_ _
                                    , Rotation, beita, pyScale)
        ShowMatrix(Rotation, 0)
        ShowMatrixByCol(beita, 1)
        ' The scale is shown only when scaling was requested, so slot 2 is left untouched
        ' otherwise.
        If isScale_ Then ShowMatrix(pyScale, 2)
    End Sub

    ''' <summary>
    ''' Shows the value named by v as the kind selected by Type_: 0 for a real matrix or number, 1
    ''' for a symbol vector, 2 for a two-dimensional array, 3 for a slice, and 4 for a symbol table.
    ''' Type_ is only read here. Cases that neither return nor jump fall through to err1 at the end.
    ''' </summary>
    Private Sub Convert(v As String, ByRef Type_ As Byte)
        Dim key_ As Integer = Type_
        Select Case key_
            Case 0
                '为实数
                Dim index1 As Integer
                ' A name found among the math variables wins over reading v as a literal number.
                ' Its contents are copied into k by GetK and shown in slot 0.
                index1 = GetMathIndex(v)
                If index1 <> -1 Then
                    '是变量
                    Dim mat1 As Matrix = Math1(index1)
                    Dim k(0, 0) As Double
                    mat1.GetK(k)
                    ShowObject(k, 0)
                    Return
                End If
                Dim value1 As Double
                ' When v is neither a variable nor a parseable number, control leaves the Select
                ' and reaches the error message.
                If Double.TryParse(v, value1) Then
                    ShowObject(value1, 0)
                    Return
                End If
            Case 1
                '为符号向量
                Dim ArryS(0) As String
                ' Every path in this case returns without error. An unknown symbol name becomes a
                ' one-element vector holding the text itself. A known symbol has each entry of its
                ' ArryValue copied as a string.
                Dim index1 As Integer = GetSymIndex(v)
                If index1 = -1 Then
                    '是符号变量名
                    ArryS(0) = v
                Else
                    ' 是符号
                    Dim sym1 As ClassSym = SymValue_(index1)
                    ' The array is resized to the entry count, so a symbol with 3 values gives
                    ' indices 0 to 2.
                    index1 = sym1.ArryValue.Count - 1
                    ReDim ArryS(index1)
                    For index1 = 0 To ArryS.Length - 1
                        ArryS(index1) = CType(sym1.ArryValue(index1), String)
                    Next
                End If
                ShowObject(ArryS, 0)
                Return
            Case 2
                '为二维数组
                Dim index1 As Integer = GetObjIndex(v)
                If index1 <> -1 Then
                    '是变量
                    If True Then
                        Dim k(0, 0) As Double
                        ' The object is shown only when ObjToMatrix succeeds. A missing object or
                        ' a failed conversion falls through to the parameter error.
                        If Run_Function.ObjToMatrix(ObjVar_(index1).Value, k) Then
                            ShowMatrix(k, 0)
                            Return
                        End If
                    End If
                End If
            Case 3
                '为切片 （由于太复杂，属于后处理）
                Return
            Case 4
                '为符号二维表
                Dim index1 As Integer = GetObjIndex(v)
                If index1 = -1 Then GoTo err1
                If True Then
                    Dim ArryS(0) As String
                    ' On success the converted strings are written into the symbol found through
                    ' Names(0), and that symbol is then displayed. A failed conversion falls
                    ' through to err1.
                    If Run_Function.ObjToSymVector(ObjVar_(index1).Value, ArryS) Then
                        index1 = SymIndex(Names(0))
                        Run_Function.ArryToSym(ArryS, SymValue_(index1))
                        DispSymVector(index1)
                        Return
                    End If
                End If
            Case Else
                ' Any other type code returns silently rather than reporting an error.
                Return
        End Select
err1:
        DispContant("参数有误", False)
    End Sub


    '' 函数 绘图函数
    Private Sub DrawFun(obj As String, par As String, color_ As String _
                        , funType_ As Byte)
        ' gg, p1 and BS1 may be borrowed from stored objects or created here. The own flags record
        ' which ones were created, so that only those are disposed at exit_.
        Dim gg As Graphics
        Dim p1 As Pen = Nothing, BS1 As Brush = Nothing
        Dim ownG As Boolean = False, ownP As Boolean = False, ownB As Boolean = False
        Dim mat1 As Matrix = Nothing
        ' Both buffers start with one element and are refilled by DrawKToPoint or DrawKToInt, so
        ' the shape cases check Length after conversion, not before.
        Dim Points() As Point = {New Point}, points2() As Integer = {New Integer}
        ' flag stays 0 unless a shape case succeeds. A missing target object or a Nothing value
        ' skips all drawing and still reaches exit_, which reports 0.
        Dim index As Integer = GetObjIndex(obj), flag As Integer = 0
        If index <> -1 Then
            If ObjVar_(index).Value IsNot Nothing Then
                Dim type1 As String = ObjVar_(index).Value.GetType.ToString
                ' The target type is matched by its full type name. An image gets a new Graphics
                ' that is disposed at the end, and its drawing stays in the bitmap. A stored
                ' Graphics is used directly and is not disposed.
                If type1 = "System.Drawing.Bitmap" Or type1 = "System.Drawing.Image" Then
                    gg = Graphics.FromImage(ObjVar_(index).Value)
                    ownG = True
                ElseIf type1 = "System.Drawing.Graphics" Then
                    gg = ObjVar_(index).Value
                Else
                    GoTo err1
                End If
                SetHQForGraph(gg)
                ' 已完成高质量设置下面设置画笔画刷，并检查是否合法
                If funType_ < 100 Then '可设置画笔的画线多边形命令
                    If color_ = "" Then
                        ' The shared black pen is not owned, so it is never disposed.
                        p1 = Pens.Black
                    Else
                        index = GetObjIndex(color_)
                        If index = -1 Then GoTo err1
                        type1 = ObjVar_(index).Value.GetType.ToString
                        If type1 = "System.Drawing.Pen" Then
                            ' A stored pen is borrowed. A color or solid brush instead yields a
                            ' new pen of the same color, which this method owns.
                            p1 = ObjVar_(index).Value
                        ElseIf type1 = "System.Drawing.Color" Then
                            p1 = New Pen(CType(ObjVar_(index).Value, Color))
                            ownP = True
                        ElseIf type1 = "System.Drawing.SolidBrush" Or type1 = "System.Drawing.Brush" Then
                            Dim s1 As SolidBrush = ObjVar_(index).Value
                            p1 = New Pen(s1.Color)
                            ownP = True
                        Else
                            GoTo err1
                        End If
                    End If

                Else  ' 可设置画刷的填充多边形命令
                    If color_ = "" Then
                        BS1 = Brushes.Black
                    Else
                        index = GetObjIndex(color_)
                        If index = -1 Then GoTo err1
                        type1 = ObjVar_(index).Value.GetType.ToString
                        ' In the fill branch a stored pen also sets p1, and a new solid brush of
                        ' the pen's color is created and owned.
                        If type1 = "System.Drawing.Pen" Then
                            p1 = ObjVar_(index).Value
                            BS1 = New SolidBrush(p1.Color)
                            ownB = True
                        ElseIf type1 = "System.Drawing.Color" Then
                            BS1 = New SolidBrush(CType(ObjVar_(index).Value, Color))
                            ownB = True
                        ElseIf type1 = "System.Drawing.SolidBrush" Or type1 = "System.Drawing.Brush" Then
                            BS1 = ObjVar_(index).Value
                        Else
                            GoTo err1
                        End If
                    End If

                End If
                ' The shape coordinates must come from a math variable. Its K1 values are
                ' converted per case into points or integers.
                index = GetMathIndex(par)
                If index = -1 Then GoTo err1
                mat1 = Math1(index)
                '已获得画图所需的所有必备条件，接写函数分派命令
                Select Case funType_
                    Case 1
                        '点也线
                        If DrawKToPoint(mat1.K1, Points) Then
                            gg.DrawLines(p1, Points)
                            flag = 1
                        End If
                    Case 2
                        ' 点也曲线
                        If DrawKToPoint(mat1.K1, Points) Then
                            gg.DrawCurve(p1, Points)
                            flag = 1
                        End If
                    Case 3
                        '点也闭合曲线
                        If DrawKToPoint(mat1.K1, Points) Then
                            gg.DrawClosedCurve(p1, Points)
                            flag = 1
                        End If
                    Case 4
                        '点也多边形
                        If DrawKToPoint(mat1.K1, Points) Then
                            gg.DrawPolygon(p1, Points)
                            flag = 1
                        End If
                    Case 5
                        ' 绘制椭圆（以中心点为圆点）
                        If DrawKToInt(mat1.K1, points2) Then
                            ' Values are centre x, centre y, x radius and y radius. Both radii
                            ' must be at least 1. For example, (50, 40, 20, 10) draws inside the
                            ' rectangle at (30, 30) of size 40×20.
                            If points2.Length <> 4 OrElse (points2(2) < 1 Or points2(3) < 1) Then GoTo err1
                            gg.DrawEllipse(p1, points2(0) - points2(2) _
                                           , points2(1) - points2(3) _
                                           , points2(2) + points2(2) _
                                           , points2(3) + points2(3))
                            flag = 1
                        End If
                    Case 6
                        '绘制圆形（以中心点为圆点）
                        If DrawKToInt(mat1.K1, points2) Then
                            If points2.Length <> 3 OrElse points2(2) < 1 Then GoTo err1
                            ' Values are centre x, centre y and radius. Radius 5 at (20, 20)
                            ' becomes the box at (15, 15) with a side of 10.
                            index = points2(2) + points2(2)
                            points2(0) -= points2(2)
                            points2(1) -= points2(2)
                            gg.DrawEllipse(p1, points2(0) _
                                           , points2(1) _
                                           , index, index)
                            flag = 1
                        End If
                    Case 7
                        ' 绘制矩形
                        If DrawKToInt(mat1.K1, points2) Then
                            If points2.Length <> 4 Then GoTo err1
                            gg.DrawRectangle(p1, points2(0), points2(1), points2(2), points2(3))
                            flag = 1
                        End If
                    Case 8
                        ' 绘制扇形 （边线不封闭）（以中心点为圆点）
                        If DrawKToInt(mat1.K1, points2) Then
                            ' Values are centre, radius, start angle and sweep angle. GDI+ reads
                            ' the angles in degrees, clockwise from the x axis, and the radius
                            ' must be positive.
                            If points2.Length <> 5 OrElse points2(2) <= 0 Then GoTo err1
                            gg.DrawPie(p1, points2(0) - points2(2) _
                                       , points2(1) - points2(2) _
                                       , points2(2) + points2(2) _
                                       , points2(2) + points2(2), points2(3), points2(4))
                            flag = 1
                        End If
                    Case 9
                        ' 绘制弧线
                        If DrawKToInt(mat1.K1, points2) Then
                            ' Only the first five values are used, so extra values are ignored
                            ' here, unlike the exact count required by the pie case.
                            If points2.Length < 5 OrElse points2(2) <= 0 Then GoTo err1
                            gg.DrawArc(p1, points2(0) - points2(2) _
                                       , points2(1) - points2(2) _
                                       , points2(2) + points2(2) _
                                       , points2(2) + points2(2), points2(3), points2(4))
                            flag = 1
                        End If
                    Case 10
                        '绘制菱形
                        If DrawKToInt(mat1.K1, points2) Then
                            If points2.Length <> 4 Then GoTo err1
                            Dim wm As Integer, hm As Integer
                            ' The four values are the box corners. The midpoints are rounded into
                            ' integers, and the four lines join the top, left, bottom and right
                            ' midpoints. For example, (0, 0, 10, 20) gives wm = 5 and hm = 10.
                            wm = (points2(0) + points2(2)) / 2
                            hm = (points2(1) + points2(3)) / 2
                            gg.DrawLine(p1, wm, points2(1), points2(0), hm)
                            gg.DrawLine(p1, wm, points2(1), points2(2), hm)
                            gg.DrawLine(p1, wm, points2(3), points2(0), hm)
                            gg.DrawLine(p1, wm, points2(3), points2(2), hm)
                            flag = 1
                        End If
                    Case 11
                        '绘制网格
                        If DrawKToInt(mat1.K1, points2) Then
                            If points2.Length <> 6 OrElse (points2(4) < 0 Or points2(5) < 0) Then GoTo err1
                            ' Values are left, top, right, bottom, column count and row count.
                            ' Spacing is the span divided by the count. For example, (0, 0, 100,
                            ' 50, 4, 2) gives vertical lines at x = 0, 25, 50, 75 and 100, and
                            ' horizontal lines at y = 0, 25 and 50.
                            Dim jg1 As Double = (points2(2) - points2(0)) / points2(4) _
                                     , jg2 As Double = (points2(3) - points2(1)) / points2(5), w As Double, h As Double
                            w = points2(0)
                            For index = 0 To points2(4)
                                ' flag is reused here as a whole-number coordinate, so each
                                ' position is rounded before drawing. It is reset to 1 after both
                                ' loops.
                                flag = w
                                gg.DrawLine(p1, flag, points2(1), flag, points2(3))
                                w = w + jg1
                            Next
                            ' The right edge is replaced by the x of the last vertical line drawn,
                            ' so the horizontal lines end exactly on it.
                            points2(2) = flag
                            h = points2(1)
                            For index = 0 To points2(5)
                                flag = h
                                gg.DrawLine(p1, points2(0), flag, points2(2), flag)
                                h = h + jg2
                            Next
                            flag = 1
                        End If
                    Case 12
                        ' 绘制括号
                        If DrawKToInt(mat1.K1, points2) Then
                            If points2.Length < 4 Then GoTo err1
                            ' Both the bracket length and the width default to 16. With a fifth
                            ' value a sixth is also required, so only 4 or 6 values are accepted.
                            Dim LengthSum As Integer = 16, width As Integer = 16

                            If points2.Length >= 5 Then
                                LengthSum = points2(4)
                                If points2.Length <> 6 Then GoTo err1
                                width = points2(5)
                            End If
                            ' DrawKuoHao decides success. A false return is reported as a
                            ' parameter error.
                            If DrawKuoHao(gg, p1, LengthSum, width, points2(0), points2(1), points2(2), points2(3)) Then
                                flag = 1
                            Else
                                GoTo err1
                            End If
                        End If

                    Case 13  ' 绘制偏心双斜箭头
                        ' Either 4 or 5 values are accepted. The optional fifth value replaces the
                        ' default of 60 passed to DrawPXSBX.
                        If DrawKToInt(mat1.K1, points2) = False OrElse points2.Length < 4 _
                            Or points2.Length > 5 Then GoTo err1
                        ' 解析详细参数
                        If points2.Length = 5 Then
                            index = points2(4)
                        Else
                            index = 60
                        End If
                        DrawPXSBX(points2(0), points2(1), points2(2), points2(3), index, gg, p1)
                        flag = 1
                    Case 14  ' 绘制对齐双斜箭头
                        ' This takes the same 4 or 5 values as case 13, but the default for the
                        ' fifth value is 18.
                        If DrawKToInt(mat1.K1, points2) = False OrElse points2.Length < 4 _
                            Or points2.Length > 5 Then GoTo err1
                        ' 解析详细参数
                        If points2.Length = 5 Then
                            index = points2(4)
                        Else
                            index = 18
                        End If
                        DrawDJSBX(points2(0), points2(1), points2(2), points2(3), index, gg, p1)
                        flag = 1

                    Case 15  ' 绘制单箭头
                        If DrawKToInt(mat1.K1, points2) = False OrElse points2.Length < 4 _
                            Or points2.Length > 7 Then GoTo err1
                        ' 解析详细参数
                        Dim angle As Double = Math.PI / 10, arrowLength As Integer = 16, fillOrDraw As Integer = 1
                        If points2.Length >= 5 Then
                            arrowLength = points2(4)
                            If points2.Length >= 6 Then
                                angle = points2(5) / 180 * Math.PI
                                If points2.Length = 7 Then
                                    fillOrDraw = points2(6)
                                End If
                            End If
                        End If
                        If Draw_Arrow(gg, points2(0), points2(1), points2(2), points2(3) _
                                       , arrowLength, angle, p1, fillOrDraw) Then
                            flag = 1
                        Else
                            GoTo err1
                        End If

                    Case 16
                        '绘制n规则多边形
                        If DrawKToInt(mat1.K1, points2) = False Then GoTo err1
                        Dim an As Double = 0
                        ' The third value must be at least 3 and the fourth at least 1. An
                        ' optional fifth value is an angle in degrees, converted to radians before
                        ' the call.
                        If (points2.Length < 4 Or points2.Length > 5) OrElse (points2(2) < 3 Or points2(3) < 1) Then GoTo err1
                        If points2.Length = 5 Then an = points2(4) * Math.PI / 180
                        DrawNRegularPolygon(points2(2), points2(0), points2(1) _
                                            , points2(3), an, False, gg, p1, BS1)
                        flag = 1
                    Case 17       ' 绘制星多边形
                        ' The matrix is flattened first so that the optional fifth and sixth
                        ' values can be read as doubles.
                        Dim K1_() As Double = CopyArry2DTo1D(mat1.K1)
                        If DrawToInt(K1_, points2, 4) Then
                            Dim StarLength As Double = 0.36, StarNumber As Integer
                            ' With exactly 4 values the star gets 5 points. A fifth value below 3
                            ' becomes 0, and one above 1000 is capped at 1000, so 2000 becomes
                            ' 1000. The ratio defaults to 0.36 unless a sixth value is given.
                            If K1_.Length = 4 Then
                                StarNumber = 5
                            Else
                                If K1_(4) < 3 Then
                                    StarNumber = 0
                                ElseIf K1_(4) > 1000 Then
                                    StarNumber = 1000
                                Else
                                    StarNumber = K1_(4)
                                End If
                                If K1_.Length > 5 Then
                                    StarLength = K1_(5)
                                End If
                            End If
                            ' The outline case passes False and the fill case 110 passes True. The
                            ' Boolean result of Draw_Star becomes the flag directly.
                            If Draw_Star(gg, BS1, p1, False, points2(0), points2(1) _
                                         , points2(2), points2(3), StarNumber, StarLength) Then
                                flag = 1
                            Else
                                flag = 0
                            End If
                        End If

                    Case 101
                        '填充闭合曲线
                        If DrawKToPoint(mat1.K1, Points) Then
                            ' Fill cases use BS1, which was resolved in the brush branch above.
                            ' Cases 101 and 102 fill the converted point list as a closed curve or
                            ' a polygon.
                            gg.FillClosedCurve(BS1, Points)
                            flag = 1
                        End If
                    Case 102
                        '填充闭合折线
                        If DrawKToPoint(mat1.K1, Points) Then
                            gg.FillPolygon(BS1, Points)
                            flag = 1
                        End If
                    Case 103
                        ' 填充矩形
                        If DrawKToInt(mat1.K1, points2) Then
                            If points2.Length <> 4 Then GoTo err1
                            gg.FillRectangle(BS1, points2(0), points2(1), points2(2), points2(3))
                            flag = 1
                        End If
                    Case 104
                        '填充菱形
                        If DrawKToInt(mat1.K1, points2) Then
                            Dim wm As Integer, hm As Integer
                            If points2.Length <> 4 Then GoTo err1
                            wm = (points2(0) + points2(2)) / 2
                            hm = (points2(1) + points2(3)) / 2
                            ' The four diamond corners are built from the box midpoints in the
                            ' order top, left, bottom, right, then filled as one polygon.
                            ReDim Points(3)
                            Points(0).X = wm
                            Points(0).Y = points2(1)
                            Points(1).X = points2(0)
                            Points(1).Y = hm
                            Points(2).X = wm
                            Points(2).Y = points2(3)
                            Points(3).X = points2(2)
                            Points(3).Y = hm
                            gg.FillPolygon(BS1, Points)
                            flag = 1
                        End If
                    Case 105
                        ' 绘制圆形（以中心点为圆点）
                        If DrawKToInt(mat1.K1, points2) Then
                            If points2.Length <> 3 OrElse points2(2) < 1 Then GoTo err1
                            index = points2(2) + points2(2)
                            points2(0) -= points2(2)
                            points2(1) -= points2(2)
                            ' This uses the same centre-and-radius rule as case 6, but fills the
                            ' circle with the brush.
                            gg.FillEllipse(BS1, points2(0) _
                                           , points2(1) _
                                           , index, index)
                            flag = 1
                        End If
                    Case 106
                        ' 绘制椭圆（以中心点为圆点）

                        If DrawKToInt(mat1.K1, points2) Then
                            If points2.Length <> 4 OrElse (points2(2) < 1 Or points2(3) < 1) Then GoTo err1
                            ' This uses the same centre-and-radii rule as case 5, filling instead
                            ' of outlining.
                            gg.FillEllipse(BS1, points2(0) - points2(2) _
                                           , points2(1) - points2(3) _
                                           , points2(2) + points2(2) _
                                           , points2(3) + points2(3))
                            flag = 1
                        End If
                    Case 107
                        ' 绘制扇形 （边线不封闭）（以中心点为圆点）
                        If DrawKToInt(mat1.K1, points2) Then
                            If points2.Length <> 5 OrElse points2(2) <= 0 Then GoTo err1
                            ' This uses the same centre, radius and degree angles as case 8,
                            ' filled with the brush.
                            gg.FillPie(BS1, points2(0) - points2(2) _
                                       , points2(1) - points2(2) _
                                       , points2(2) + points2(2) _
                                       , points2(2) + points2(2), points2(3), points2(4))
                            flag = 1
                        End If
                    Case 108  ' 填充对齐双斜箭头
                        If DrawKToInt(mat1.K1, points2) = False OrElse points2.Length < 4 _
                            Or points2.Length > 5 Then GoTo err1
                        ' 解析详细参数
                        If points2.Length = 5 Then
                            index = points2(4)
                        Else
                            index = 18
                        End If
                        ' The optional fifth value replaces the default of 18, the same as in case
                        ' 14.
                        FillDJSBX(points2(0), points2(1), points2(2), points2(3), index, gg, BS1)
                        flag = 1

                    Case 109
                        ' 绘制n规则多边形
                        If DrawKToInt(mat1.K1, points2) = False Then GoTo err1
                        Dim an As Double = 0
                        If (points2.Length < 4 Or points2.Length > 5) OrElse (points2(2) < 3 Or points2(3) < 1) Then GoTo err1
                        If points2.Length = 5 Then an = points2(4) * Math.PI / 180
                        ' This uses the same value rules as case 16, with True passed to request
                        ' filling.
                        DrawNRegularPolygon(points2(2), points2(0), points2(1) _
                                            , points2(3), an, True, gg, p1, BS1)
                        flag = 1
                    Case 110
                        '填充星多边形
                        Dim K1_() As Double = CopyArry2DTo1D(mat1.K1)
                        If DrawToInt(K1_, points2, 4) Then
                            Dim StarLength As Double = 0.36, StarNumber As Integer
                            ' This uses the same point-count clamp and default ratio as case 17.
                            If K1_.Length = 4 Then
                                StarNumber = 5
                            Else
                                If K1_(4) < 3 Then
                                    StarNumber = 0
                                ElseIf K1_(4) > 1000 Then
                                    StarNumber = 1000
                                Else
                                    StarNumber = K1_(4)
                                End If
                                If K1_.Length > 5 Then
                                    StarLength = K1_(5)
                                End If
                            End If
                            If Draw_Star(gg, BS1, p1, True, points2(0), points2(1) _
                                         , points2(2), points2(3), StarNumber, StarLength) Then
                                flag = 1
                            Else
                                flag = 0
                            End If
                        End If
                End Select
            End If
        End If
        ' Success and skipped paths jump past err1 so that a flag already set to 1 is kept.
        GoTo exit_
err1:
        flag = 0
exit_:
        ' The result is reported before disposal. Only objects created in this call are disposed,
        ' and stored pens, brushes and Graphics objects stay usable.
        ObjSetFlag(flag, 0)
        If ownP AndAlso p1 IsNot Nothing Then p1.Dispose()
        If ownB AndAlso BS1 IsNot Nothing Then BS1.Dispose()
        If ownG AndAlso gg IsNot Nothing Then gg.Dispose()
    End Sub

    '创建一个Graphics对象
    Private Sub DrawCreateGraphics(obj As String)
        ' An image or bitmap name gives a Graphics drawing onto that image. Any other text is
        ' resolved through getSymMatrix and read as an integer device-context handle. The new
        ' Graphics goes to ShowObject slot 0 and is not disposed here.
        Dim gg As Graphics
        Dim index As Integer = GetObjIndex(obj)
        If index <> -1 Then
            Dim type1 As String = ObjVar_(index).Value.GetType.ToString
            If type1 = "System.Drawing.Bitmap" Then
                gg = Graphics.FromImage(ObjVar_(index).Value)
            ElseIf type1 = "System.Drawing.Image" Then
                gg = Graphics.FromImage(ObjVar_(index).Value)
            Else
                DispContant("参数有误", False)
                Return
            End If
        Else
            obj = getSymMatrix(obj)
            If Not Integer.TryParse(obj, index) Then
                DispContant("参数有误", False)
                Return
            End If
            Try
                ' An invalid handle makes FromHdc throw, which is reported as a parameter error
                ' instead of propagating.
                gg = Graphics.FromHdc(index)
            Catch ex As Exception
                DispContant("参数有误", False)
                Return
            End Try
        End If
        ' The quality settings are applied before the object is handed out, so every Graphics
        ' created here starts out with them.
        SetHQForGraph(gg)
        ShowObject(gg, 0)
    End Sub
#End Region

End Class
