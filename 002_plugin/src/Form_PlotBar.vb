''' <summary>
''' A Windows Forms chart window whose public DrawType, set before the form loads, selects the
''' renderer: a bar chart (0), a filled area chart (1), a tree map of proportional rectangles (2),
''' or an interactive 3D point-set viewer (4, with 5 as a temporary point-marking mode). For bar and
''' area charts, callers fill the public data arrays and call BarInit; for the tree map they call
''' InitDrawMatrixTree. For the viewer they fill KF from index 1 upward, and Load runs SlamLoad,
''' which derives positions, the visible 3D box, the projected view window and the zoom. Each
''' renderer paints a fresh Bitmap, disposes the picture box's old image and puts the new one in its
''' place. MinX, MaxX, MinY and MaxY are shared by all modes but mean different things in each.
''' Context-menu handlers change a setting and call the matching renderer, while the mouse handlers
''' pan the 3D view and draw the marking line.
''' </summary>
Public Class Form_PlotBar

    ''' <summary>
    ''' Selects the renderer used by DrawALL, Load and the menu handlers: 0 bar chart, 1 area chart,
    ''' 2 tree map, 4 the 3D viewer. SLAM_Find switches it to 5 while a marking line follows the
    ''' cursor, and PictureBox_obj_Click returns it to 4 while RunMouse is set. It must be set
    ''' before the form loads, because Load reads it to hide menu items and choose the first
    ''' drawing.
    ''' </summary>
    Public DrawType As Byte = 0

    ''' <summary>
    ''' Plot-area geometry in pixels. In bar and area mode, Draw_x is the left edge and Draw_y the
    ''' pixel row of the x axis, and the plot extends Draw_Height upward and Draw_Width rightward.
    ''' In the 3D viewer, Draw_x and Draw_y are both 20-pixel margins, so Draw_y is the top edge and
    ''' Draw_y + Draw_Height the bottom.
    ''' </summary>
    Private Draw_Width As Integer
    Private Draw_Height As Integer
    Private Draw_x As Integer
    Private Draw_y As Integer
    ''' <summary>
    ''' Background fill for every renderer. The 3D viewer replaces it with its own grey at load, and
    ''' the background menu item changes it and redraws through DrawALL.
    ''' </summary>
    Private ColorBack As Color = Color.FromArgb(218, 242, 255)
    ''' <summary>
    ''' Becomes True at the end of BarInit and of Load; the ResizeEnd handler redraws only while it
    ''' is True.
    ''' </summary>
    Private IsRun As Boolean = False
    '
    '条形图
    '
    Public BarColor As SolidBrush = New SolidBrush(Color.Blue)
    ''' <summary>
    ''' Fonts scaled from the form font when the instance is created: AxisFont for the title and
    ''' axis names, ValueFont for tick and tree-map labels, ValueFont2 for the two values beside the
    ''' tree-map colour bar. The font menu items replace the first two and rerun the resize logic,
    ''' because the margins are measured with them.
    ''' </summary>
    Private AxisFont As Font = New Font(Me.Font.Name, Me.Font.Size * 1.4)
    Private ValueFont As Font = New Font(Me.Font.Name, Me.Font.Size * 1.1)
    Private ValueFont2 As Font = New Font(Me.Font.Name, Me.Font.Size * 1.1)
    ''' <summary>
    ''' When True, the bar and area charts also draw the top and right frame lines;
    ''' ToolStripMenuItem5 toggles it.
    ''' </summary>
    Private IsAll As Boolean = True
    Public YAxisName As String = "y"
    Public XAxisName As String = "x"
    ''' <summary>
    ''' YLabel has two roles. In bar and area mode, BarInit overwrites it with one text per y tick,
    ''' and the renderers index it by tick number. In the tree map it holds one label per value in
    ''' BarUp_Y and is reordered with it when InitDrawMatrixTree sorts. XLabel holds one label per
    ''' bar, defaulting to the BarX value text.
    ''' </summary>
    Public YLabel As String() = New String(0) {}
    Public XLabel As String() = New String(0) {}
    'Y轴
    Public BarUp_Y As Double() = New Double(0) {}
    Public BarDown_Y As Double() = New Double(0) {}
    ''' <summary>
    ''' Bar width in x-axis units, one per bar. When the length does not match, BarInit sets 0.8 or
    ''' 0.8 times the largest gap between neighbouring BarX values. The enlarge and shrink items
    ''' scale it by 1.25 and 0.8, which undo each other.
    ''' </summary>
    Public BarY_X_Witdh As Double() = New Double(0) {}
    'X轴
    Public BarX As Double() = New Double(0) {}
    ''' <summary>
    '''DrawBar函数设置该变量
    '''[BarX]的范围
    ''' </summary>
    Public MinX, MaxX As Double
    ''' <summary>
    ''' These four are shared by several modes with different meanings. In bar and area mode they
    ''' are the padded data range of the axes. In the 3D viewer, MinX and MinY are the projected
    ''' coordinates shown at the plot's left and bottom edges, and MaxX and MaxY only feed the
    ''' initial zoom. In the tree map, MaxY holds the sum of all values, MinX the smallest value and
    ''' MaxX the colour scale factor read by GetColor(Double).
    ''' </summary>
    Public MinY, MaxY As Double
    ''' <summary>
    ''' y轴起始值
    ''' </summary>
    Public StartY, StepY As Double
    ''' <summary>
    ''' Title text. When it is empty no title is drawn, and the tree map starts its layout 20 pixels
    ''' from the top instead of below the title.
    ''' </summary>
    Public Title As String = ""
    ''' <summary>
    ''' Data value at which a horizontal reference line is drawn with LineColor; the line is skipped
    ''' when the value lies outside MinY..MaxY.
    ''' </summary>
    Public LinePosition As Double = 0
    Public LineColor As Pen = New Pen(Brushes.Black, 1.0)
    '
    'SLAM查看
    '
    Public KF As ClassDrawSLAM() = New ClassDrawSLAM(0) {}
    ''' <summary>
    ''' Both angles are in degrees; GetLookPosition converts them to radians and builds the
    ''' projection matrix from them. SlamLoad starts at 30 and 135, the same pair the xy-z preset
    ''' restores.
    ''' </summary>
    Public Look3D_k1, Look3D_k2 As Double 'x-y平面的旋转角，x正向指向上,y正向指向右,仰角
    ''' <summary>
    ''' Pixels per projected unit. SlamLoad fits the view window to the picture box and sets both to
    ''' the smaller value, so the projection keeps its aspect ratio; SLAM_Zoom multiplies both by
    ''' the same factor.
    ''' </summary>
    Private ZoomX, ZoomY As Double
    ''' <summary>
    ''' Projected 2D positions of the origin (index 0) and the unit x, y and z axis ends (1 to 3),
    ''' used only for the small axis gizmo in the lower-left corner drawn by SLAM_Draw.
    ''' </summary>
    Private SLAM_Axis_x As Double() = New Double(3) {}
    Private SLAM_Axis_y As Double() = New Double(3) {}
    ''' <summary>
    ''' The 3D box that decides which points are shown, inclusive on every side. SlamLoad sets it to
    ''' the bounding box of all points, so every point starts visible; SLAM_TouYing replaces it with
    ''' user-entered limits.
    ''' </summary>
    Private SLAM_Min_x, SLAM_Min_y, SLAM_Min_z As Double
    Private SLAM_Max_x, SLAM_Max_y, SLAM_Max_z As Double
    ''' <summary>
    ''' Set index and point index of the point chosen by SLAM_Find; MouseMove in mode 5 draws a line
    ''' from that point's pixel position to the cursor.
    ''' </summary>
    Private SLAM_Add_KF_Index_i As Integer
    Private SLAM_Add_KF_Index_j As Integer
    ''' <summary>
    ''' SLAM_Font draws point IDs and SLAM_Font_Label the legend names. SLAM_Getw recomputes SLAM_w
    ''' and SLAM_h from the label font, and SLAM_h sets the legend swatch height.
    ''' </summary>
    Private SLAM_Font As Font = Me.Font
    Private SLAM_Font_Label As Font = New Font(Me.Font.FontFamily.Name, 12.5F)
    Private SLAM_w As Integer = 12
    Private SLAM_h As Integer = 2
    ''' <summary>
    ''' Copy of the viewer image taken when marking mode starts. Each mode-5 mouse move draws on a
    ''' fresh copy of it, so only one marking line is visible at a time.
    ''' </summary>
    Private SlamBit As Bitmap
    '
    '鼠标
    '
    Private Mouse_x, Mouse_y As Double
    ''' <summary>
    ''' Screen position of the cursor when the drag started, read from Control.MousePosition, which
    ''' is in screen coordinates.
    ''' </summary>
    Private Mouse_i, Mouse_j As Integer
    ''' <summary>
    ''' Cursor offset already applied to the stored point pixel positions; the next move shifts
    ''' points only by the difference from it.
    ''' </summary>
    Private mouse_dx, mouse_dy As Integer
    ''' <summary>
    ''' Last cursor position inside the picture box, in client coordinates; SLAM_Zoom zooms around
    ''' it.
    ''' </summary>
    Private MousePositionP As Point
    ''' <summary>
    ''' Whether DrawBar draws horizontal grid lines at each y tick; the area chart does not read it.
    ''' </summary>
    Private isDrawGrid_ As Boolean = True
    ''' <summary>
    ''' Pen for the grid lines. Load makes it a grey dotted pen for the bar chart, and the colour,
    ''' width and line-style items edit it in place.
    ''' </summary>
    Private gridColorPen As Pen = New Pen(Brushes.Black, 1)
    ''' <summary>
    ''' Environment.TickCount of the last handled drag or marking move, used to limit redraws to
    ''' about one per 88 milliseconds (4000 \ 45 in integer division).
    ''' </summary>
    Private MouseTime As Long
    ''' <summary>
    ''' True while a drag pans the 3D view or while marking mode is active; MouseUp clears it.
    ''' </summary>
    Private RunMouse As Boolean = False
#Region "SLAM3D"
    ''' <summary>
    ''' 计算字符宽度
    ''' </summary>
    Private Sub SLAM_Getw()
        Dim g As Graphics = PictureBox_obj.CreateGraphics
        SLAM_w = 0
        SLAM_h = g.MeasureString("1", SLAM_Font_Label).Height
        Dim vx As Integer
        For i = 1 To KF.Length - 1
            vx = g.MeasureString(KF(i).Name, SLAM_Font_Label).Width
            If vx > SLAM_w Then SLAM_w = vx
        Next
        g.Dispose()
    End Sub
    ''' <summary>
    '''  根据设置的 SLAM_Min_x, SLAM_Max_x,SLAM_Min_y SLAM_Max_y, SLAM_Min_z SLAM_Max_z
    ''' 判断顶点是否显示
    ''' </summary>
    ''' <param name="p"></param>
    Private Sub SLAM_SetShow(ByRef p As ClassDrawSLAM)
        For i = 0 To p.x.Length - 1
            p.PointIsShow(i) = False
            If p.x(i) >= SLAM_Min_x And p.x(i) <= SLAM_Max_x Then
                If p.y(i) >= SLAM_Min_y And p.y(i) <= SLAM_Max_y Then
                    If p.z(i) >= SLAM_Min_z And p.z(i) <= SLAM_Max_z Then
                        p.PointIsShow(i) = True
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' 求x,y,z 在该窗体的x,y轴的最小值最大值
    ''' </summary>
    Private Sub SLAM_MaxMin()
        Dim x(8) As Double
        Dim y(8) As Double
        Dim ty(1) As Double
        Dim k As Double(,) = New Double(3, 3) {}
        k = GetLookPosition(Look3D_k1, Look3D_k2) '返回旋转矩阵 
        '得到大盒子顶点在设定姿态的x,y坐标
        ty = Mul(k, SLAM_Min_x, SLAM_Min_y, SLAM_Min_z)
        ' Each Mul call projects one of the eight min/max combinations of the three axes, and its
        ' two returned values become the corner's 2D position.
        x(0) = ty(0) : y(0) = ty(1)
        ty = Mul(k, SLAM_Min_x, SLAM_Min_y, SLAM_Max_z)
        x(1) = ty(0) : y(1) = ty(1)
        ty = Mul(k, SLAM_Min_x, SLAM_Max_y, SLAM_Min_z)
        x(2) = ty(0) : y(2) = ty(1)
        ty = Mul(k, SLAM_Min_x, SLAM_Max_y, SLAM_Max_z)
        x(3) = ty(0) : y(3) = ty(1)
        ty = Mul(k, SLAM_Max_x, SLAM_Min_y, SLAM_Min_z)
        x(4) = ty(0) : y(4) = ty(1)
        ty = Mul(k, SLAM_Max_x, SLAM_Min_y, SLAM_Max_z)
        x(5) = ty(0) : y(5) = ty(1)
        ty = Mul(k, SLAM_Max_x, SLAM_Max_y, SLAM_Min_z)
        x(6) = ty(0) : y(6) = ty(1)
        ty = Mul(k, SLAM_Max_x, SLAM_Max_y, SLAM_Max_z)
        x(7) = ty(0) : y(7) = ty(1)
        GetMaxMin(x, MaxX, MinX) : GetMaxMin(y, MaxY, MinY)
    End Sub
    ''' <summary>
    ''' 计算每个顶点的朝向面
    ''' </summary>
    ''' <param name="p"></param>
    Private Sub SLAM_GetPoseRectangle(ByRef p As ClassDrawSLAM)
        Dim i As Integer
        Dim la, lb, lc, ld As Double
        Dim k(1, 2) As Double
        Dim a As Double
        Dim vx, vy, vz, d As Double
        Dim juzhen(2, 2) As Double
        Dim jtemp(2) As Double
        Dim Result(1, 1) As Double
        Dim t(1) As Double
        Dim q(3) As Double
        Dim f(3) As Double
        ' a = PoseSize/√2. In the general case the corners sit at distance a from the point along
        ' two perpendicular unit directions, giving a square whose side equals PoseSize (PoseSize
        ' 2 gives a ≈ 1.414 and side 2). The axis-aligned cases instead offset two coordinates by
        ' ±a.
        a = p.PoseSize / Math.Sqrt(2)
        q(0) = -a : f(0) = -a
        q(1) = a : f(1) = f(0)
        q(2) = q(1) : f(2) = a
        q(3) = q(0) : f(3) = a
        For i = 0 To p.xd.Length - 1
            ' la, lb and lc are R(2,1)−R(1,2), R(0,2)−R(2,0) and R(1,0)−R(0,1), and ld is their
            ' squared length. ld = 0 means the block is symmetric and yields no direction.
            la = p.R(i, 2, 1) - p.R(i, 1, 2) : lb = p.R(i, 0, 2) - p.R(i, 2, 0) : lc = p.R(i, 1, 0) - p.R(i, 0, 1) : ld = la * la + lb * lb + lc * lc
            ' Fallback for a zero vector: a square in the x-z plane with corners offset ±a in x
            ' and z, and the apex PoseSize above the point in y.
            If ld = 0.0 Then
                p.PoseRectangle_x(i, 0) = p.x(i) - a : p.PoseRectangle_y(i, 0) = p.y(i) : p.PoseRectangle_z(i, 0) = p.z(i) - a
                p.PoseRectangle_x(i, 1) = p.x(i) + a : p.PoseRectangle_y(i, 1) = p.y(i) : p.PoseRectangle_z(i, 1) = p.PoseRectangle_z(i, 0)
                p.PoseRectangle_x(i, 2) = p.PoseRectangle_x(i, 1) : p.PoseRectangle_y(i, 2) = p.y(i) : p.PoseRectangle_z(i, 2) = p.z(i) + a
                p.PoseRectangle_x(i, 3) = p.PoseRectangle_x(i, 0) : p.PoseRectangle_y(i, 3) = p.y(i) : p.PoseRectangle_z(i, 3) = p.PoseRectangle_z(i, 2)
                p.PoseRectangle_x(i, 4) = p.x(i) : p.PoseRectangle_y(i, 4) = p.y(i) + p.PoseSize : p.PoseRectangle_z(i, 4) = p.z(i)
            Else
                ' ld is reused, first as 1/length to place the apex PoseSize along the unit vector
                ' (la, lb, lc). It is then reused as the plane constant, so that la·x + lb·y +
                ' lc·z = ld holds at the point.
                ld = 1 / Math.Sqrt(ld) : p.PoseRectangle_x(i, 4) = p.x(i) + p.PoseSize * la * ld : p.PoseRectangle_y(i, 4) = p.y(i) + p.PoseSize * lb * ld : p.PoseRectangle_z(i, 4) = p.z(i) + p.PoseSize * lc * ld
                '
                ld = la * p.x(i) + lb * p.y(i) + lc * p.z(i) ' 形如 ax+by+cz=d
                ' The branches below pick a second point (vx, vy, vz) on that plane, so its
                ' difference from the point is an in-plane direction; each branch avoids dividing
                ' by a zero coefficient.
                If la <> 0.0 Then
                    If ld <> 0.0 Then
                        ' General case: fix vy and vz one unit past the point and solve the plane
                        ' equation for vx. While the numerator d is zero, both are stepped by one
                        ' and d is adjusted by −lb − lc, which keeps it equal to ld − lb·vy −
                        ' lc·vz.
                        vy = p.y(i) + 1.0 : vz = p.z(i) + 1.0
                        d = ld - lb * vy - vz * lc
                        Do While d = 0.0
                            vy += 1 : vz += 1
                            d = d - lb - lc
                        Loop
                        vx = d / la
                    ElseIf lb = 0.0 Then
                        ' Vector parallel to the x axis: a square in the y-z plane with corners ±a
                        ' in y and z. Continue For keeps the apex already set from the unit
                        ' vector.
                        If lc = 0.0 Then 'x 平面
                            p.PoseRectangle_x(i, 0) = p.x(i) : p.PoseRectangle_y(i, 0) = p.y(i) - a : p.PoseRectangle_z(i, 0) = p.z(i) - a
                            p.PoseRectangle_x(i, 1) = p.x(i) : p.PoseRectangle_y(i, 1) = p.PoseRectangle_y(i, 0) : p.PoseRectangle_z(i, 1) = p.z(i) + a
                            p.PoseRectangle_x(i, 2) = p.x(i) : p.PoseRectangle_y(i, 2) = p.y(i) + a : p.PoseRectangle_z(i, 2) = p.PoseRectangle_z(i, 1)
                            p.PoseRectangle_x(i, 3) = p.x(i) : p.PoseRectangle_y(i, 3) = p.PoseRectangle_y(i, 2) : p.PoseRectangle_z(i, 3) = p.PoseRectangle_z(i, 0)
                            Continue For
                        End If
                        ' Plane through the origin with lb = 0: choose vy = 0 and vx one past the
                        ' point, and solve la·vx + lc·vz = 0 for vz.
                        vx = p.x(i) + 1.0 : vz = -la * vx / lc : vy = 0.0
                    Else
                        ' Plane through the origin with lb ≠ 0: choose vz = 0 and solve la·vx +
                        ' lb·vy = 0 for vy.
                        vz = 0.0 : vx = 1.0 + p.x(i) : vy = -la * vx / lb
                    End If
                ElseIf lb = 0.0 Then 'z 平面
                    p.PoseRectangle_x(i, 0) = p.x(i) - a : p.PoseRectangle_y(i, 0) = p.y(i) - a : p.PoseRectangle_z(i, 0) = p.z(i)
                    p.PoseRectangle_x(i, 1) = p.x(i) + a : p.PoseRectangle_y(i, 1) = p.PoseRectangle_y(i, 0) : p.PoseRectangle_z(i, 1) = p.z(i)
                    p.PoseRectangle_x(i, 2) = p.PoseRectangle_x(i, 1) : p.PoseRectangle_y(i, 2) = p.y(i) + a : p.PoseRectangle_z(i, 2) = p.z(i)
                    p.PoseRectangle_x(i, 3) = p.PoseRectangle_x(i, 0) : p.PoseRectangle_y(i, 3) = p.PoseRectangle_y(i, 2) : p.PoseRectangle_z(i, 3) = p.z(i)
                    p.PoseRectangle_x(i, 4) = p.x(i) : p.PoseRectangle_y(i, 4) = p.y(i) : p.PoseRectangle_z(i, 4) = p.z(i) + p.PoseSize
                    Continue For
                Else
                    ' la = 0 and lb ≠ 0: with vz = 0 the plane equation reduces to lb·vy = ld,
                    ' whatever vx is.
                    vz = 0.0 : vy = ld / lb : vx = 1.0 + p.x(i)
                End If
                ' Turns the chosen plane point into a direction from the point and normalises it
                ' into row 0 of k, the first in-plane axis.
                vx = vx - p.x(i) : vy = vy - p.y(i) : vz = vz - p.z(i)
                d = vz * vz + vy * vy + vx * vx
                d = 1.0 / Math.Sqrt(d)
                k(0, 0) = vx * d : k(0, 1) = vy * d : k(0, 2) = vz * d
                '
                juzhen(0, 0) = la : juzhen(0, 1) = lb : juzhen(0, 2) = lc : jtemp(0) = 0.0
                juzhen(1, 0) = vx : juzhen(1, 1) = vy : juzhen(1, 2) = vz : jtemp(1) = 0.0
                '
                d = juzhen(0, 1) * juzhen(1, 2) - juzhen(0, 2) * juzhen(1, 1)
                If d <> 0.0 Then
                    jtemp(0) = jtemp(0) - juzhen(0, 0) : jtemp(1) = jtemp(1) - juzhen(1, 0)
                    vx = d : vy = juzhen(1, 2) * jtemp(0) - juzhen(0, 2) * jtemp(1) : vz = juzhen(0, 1) * jtemp(1) - juzhen(1, 1) * jtemp(0)
                Else
                    d = juzhen(0, 0) * juzhen(1, 1) - juzhen(0, 1) * juzhen(1, 0)
                    If d <> 0.0 Then
                        jtemp(0) = jtemp(0) - juzhen(0, 2) : jtemp(1) = jtemp(1) - juzhen(1, 2)
                        vz = d : vx = juzhen(1, 1) * jtemp(0) - juzhen(0, 1) * jtemp(1) : vy = juzhen(0, 0) * jtemp(1) - juzhen(1, 0) * jtemp(0)
                    Else
                        d = juzhen(0, 0) * juzhen(1, 2) - juzhen(0, 2) * juzhen(1, 0)
                        jtemp(0) = jtemp(0) - juzhen(0, 1) : jtemp(1) = jtemp(1) - juzhen(1, 1) : vy = d : vx = juzhen(1, 2) * jtemp(0) - juzhen(0, 2) * jtemp(1) : vz = juzhen(0, 0) * jtemp(1) - juzhen(1, 0) * jtemp(0)
                    End If
                End If
                ' Normalising gives the second in-plane axis in row 1 of k, perpendicular to the
                ' first.
                d = vx * vx + vy * vy + vz * vz
                d = 1.0 / Math.Sqrt(d)
                k(1, 0) = vx * d : k(1, 1) = vy * d : k(1, 2) = vz * d
                ' Corners 0 and 1 are the point plus a times each axis. Corners 2 and 3 mirror
                ' them through the point (2·p − corner), so the four run around the square in
                ' order.
                p.PoseRectangle_x(i, 0) = k(0, 0) * a + p.x(i) : p.PoseRectangle_y(i, 0) = k(0, 1) * a + p.y(i) : p.PoseRectangle_z(i, 0) = k(0, 2) * a + p.z(i)
                p.PoseRectangle_x(i, 1) = k(1, 0) * a + p.x(i) : p.PoseRectangle_y(i, 1) = k(1, 1) * a + p.y(i) : p.PoseRectangle_z(i, 1) = k(1, 2) * a + p.z(i)
                p.PoseRectangle_x(i, 2) = p.x(i) + p.x(i) - p.PoseRectangle_x(i, 0) : p.PoseRectangle_y(i, 2) = p.y(i) + p.y(i) - p.PoseRectangle_y(i, 0) : p.PoseRectangle_z(i, 2) = p.z(i) + p.z(i) - p.PoseRectangle_z(i, 0)
                p.PoseRectangle_x(i, 3) = p.x(i) + p.x(i) - p.PoseRectangle_x(i, 1) : p.PoseRectangle_y(i, 3) = p.y(i) + p.y(i) - p.PoseRectangle_y(i, 1) : p.PoseRectangle_z(i, 3) = p.z(i) + p.z(i) - p.PoseRectangle_z(i, 1)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Replaces x, y and z of each point with −Rᵀ·T, computed from that point's R block and T row:
    ''' coordinate c becomes −(R(0,c)·T(0) + R(1,c)·T(1) + R(2,c)·T(2)). SlamLoad runs it only for
    ''' IsKF sets, before SLAM_GetPoseRectangle builds its squares around these coordinates.
    ''' </summary>
    Private Sub SLAM_GetCenter(ByRef p As ClassDrawSLAM)
        For i = 0 To p.x.Length - 1
            p.x(i) = -p.R(i, 0, 0) * p.T(i, 0) - p.R(i, 1, 0) * p.T(i, 1) - p.R(i, 2, 0) * p.T(i, 2)
            p.y(i) = -p.R(i, 0, 1) * p.T(i, 0) - p.R(i, 1, 1) * p.T(i, 1) - p.R(i, 2, 1) * p.T(i, 2)
            p.z(i) = -p.R(i, 0, 2) * p.T(i, 0) - p.R(i, 1, 2) * p.T(i, 1) - p.R(i, 2, 2) * p.T(i, 2)
        Next
    End Sub
    ''' <summary>
    ''' 矩阵变换
    ''' </summary>
    ''' <param name="p"></param>
    ''' <param name="k"></param>
    Private Sub SLAM_Mul(ByRef p As ClassDrawSLAM, ByRef k As Double(,))
        Dim i, j As Integer
        Dim t(1) As Double
        For i = 0 To p.x.Length - 1
            t = Mul(k, p.x(i), p.y(i), p.z(i)) : p.xd(i) = t(0) : p.yd(i) = t(1)
        Next
        If p.IsKF = True Then
            For i = 0 To p.x.Length - 1
                For j = 0 To 4
                    t = Mul(k, p.PoseRectangle_x(i, j), p.PoseRectangle_y(i, j), p.PoseRectangle_z(i, j))
                    p.Pose_x(i, j) = t(0) : p.Pose_y(i, j) = t(1)
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Renders the whole 3D view from the pixel positions already stored in each set (Point and
    ''' PosePoint), so SLAM_GetPoint must have run after any change to angles, zoom, view window or
    ''' visibility. It draws the point sets, then a legend at the top right, then the axis gizmo,
    ''' and swaps the new bitmap into the picture box.
    ''' </summary>
    Private Sub SLAM_Draw()
        ' Processes pending window messages before painting. MouseMove sets MouseTime beyond any
        ' tick count before its own DoEvents and redraw, so moves handled re-entrantly here return
        ' at once.
        Application.DoEvents()
        Dim i, j, v As Integer
        Dim ADD_KF_w As Integer = PictureBox_obj.Width
        Dim ADD_KF_h As Integer = PictureBox_obj.Height
        Dim bit As Bitmap = New Bitmap(ADD_KF_w, ADD_KF_h)
        Dim g As Graphics = Graphics.FromImage(bit)
        SetHQForGraph(g)
        g.Clear(ColorBack)
        Dim p As ClassDrawSLAM
        For i = 1 To KF.Length - 1
            p = KF(i)
            ' Hidden sets are skipped here but still appear in the legend below.
            If p.IsShow = True Then
                v = p.Point.Length - 1
                If p.IsKF = True Then
                    ' Pose wireframe: four edges join corners 0-1-2-3 into the square, and four
                    ' join each corner to apex 4.
                    If p.IsDrawPose = True Then '绘制面框
                        For j = 0 To v
                            If p.PointIsShow(j) = True Then
                                g.DrawLine(p.PoseColorPen, p.PosePoint(j, 0).X, p.PosePoint(j, 0).Y, p.PosePoint(j, 1).X, p.PosePoint(j, 1).Y)
                                g.DrawLine(p.PoseColorPen, p.PosePoint(j, 2).X, p.PosePoint(j, 2).Y, p.PosePoint(j, 1).X, p.PosePoint(j, 1).Y)
                                g.DrawLine(p.PoseColorPen, p.PosePoint(j, 2).X, p.PosePoint(j, 2).Y, p.PosePoint(j, 3).X, p.PosePoint(j, 3).Y)
                                g.DrawLine(p.PoseColorPen, p.PosePoint(j, 0).X, p.PosePoint(j, 0).Y, p.PosePoint(j, 3).X, p.PosePoint(j, 3).Y)
                                g.DrawLine(p.PoseColorPen, p.PosePoint(j, 0).X, p.PosePoint(j, 0).Y, p.PosePoint(j, 4).X, p.PosePoint(j, 4).Y)
                                g.DrawLine(p.PoseColorPen, p.PosePoint(j, 1).X, p.PosePoint(j, 1).Y, p.PosePoint(j, 4).X, p.PosePoint(j, 4).Y)
                                g.DrawLine(p.PoseColorPen, p.PosePoint(j, 2).X, p.PosePoint(j, 2).Y, p.PosePoint(j, 4).X, p.PosePoint(j, 4).Y)
                                g.DrawLine(p.PoseColorPen, p.PosePoint(j, 3).X, p.PosePoint(j, 3).Y, p.PosePoint(j, 4).X, p.PosePoint(j, 4).Y)
                            End If
                        Next
                    End If
                    ' The polyline passes through every entry of Point in index order, visible or
                    ' not.
                    If p.IsShowLine = True Then g.DrawLines(p.LinePen, p.Point)
                    If p.IsDrawKF = True Then '绘制中心
                        ' ADD_KF_h and ADD_KF_w are reused as half-size and size, so each centre
                        ' is a CenterSize square centred on the point. CenterSize 5 gives a
                        ' half-size of 2 after Integer rounding.
                        ADD_KF_h = p.CenterSize / 2
                        ADD_KF_w = p.CenterSize
                        For j = 0 To v
                            If p.PointIsShow(j) = True Then g.FillRectangle(p.CenterSolidBrush, p.Point(j).X - ADD_KF_h, p.Point(j).Y - ADD_KF_h, ADD_KF_w, ADD_KF_w)
                        Next
                    End If
                Else
                    ' Sets without IsKF always draw their centres and have no pose wireframe.
                    If p.IsShowLine = True Then g.DrawLines(p.LinePen, p.Point)
                    ADD_KF_h = p.CenterSize / 2
                    ADD_KF_w = p.CenterSize
                    For j = 0 To v
                        If p.PointIsShow(j) = True Then g.FillRectangle(p.CenterSolidBrush, p.Point(j).X - ADD_KF_h, p.Point(j).Y - ADD_KF_h, ADD_KF_w, ADD_KF_w)
                    Next
                End If
                ' IDs are the point indices, written at each visible point with the set's centre
                ' brush.
                If p.IsShowID = True Then ' 绘制ID
                    For j = 0 To v
                        If p.PointIsShow(j) = True Then g.DrawString(j.ToString, SLAM_Font, p.CenterSolidBrush, p.Point(j))
                    Next
                End If
            End If
        Next
        '
        '  绘制颜色框
        '
        Dim Arr_Y As Integer = Draw_y + 0
        ' Legend rows start at Draw_y. Each swatch is SLAM_h high and 60 wide, the name is
        ' right-aligned to end at Arr_X, and rows are SLAM_h + 6 apart.
        Dim Arr_H As Integer = SLAM_h
        Dim Arr_X As Integer '标签距离右边
        Dim Arr_W As Integer = 60
        Dim sfa As StringFormat = New StringFormat
        sfa.Alignment = StringAlignment.Far
        Dim SB As SolidBrush = New SolidBrush(Color.Black)
        Dim SB_B As SolidBrush
        ' The background's ToArgb value is compared with a fixed threshold to choose black or
        ' white text for the legend and gizmo labels.
        If ColorBack.ToArgb > -8388608 Then
            SB_B = Brushes.Black
        Else
            SB_B = Brushes.White
        End If
        ' The swatch starts two pixels right of Arr_X and ends Draw_x pixels from the bitmap's
        ' right edge; names end at Arr_X, just left of it.
        Arr_X = bit.Width - Draw_x - Arr_W - 2
        For i = 1 To KF.Length - 1
            p = KF(i)
            ' The swatch takes the centre colour, except for an IsKF set whose centres are hidden
            ' while its pose is drawn, which shows the pose colour instead.
            SB.Color = p.CenterSolidBrush.Color
            If p.IsKF = True AndAlso p.IsDrawKF = False AndAlso p.IsDrawPose = True Then SB.Color = p.PoseColorPen.Color
            g.DrawString(p.Name, SLAM_Font_Label, SB_B, Arr_X, Arr_Y - 1, sfa)
            g.FillRectangle(SB, Arr_X + 2, Arr_Y, Arr_W, Arr_H)
            Arr_Y += Arr_H + 6
        Next
        '
        '坐标轴
        '
        Dim ST() As Point = New Point(3) {}
        Dim xmax, xmin, ymax, ymin As Double '坐标轴
        Dim ax_dy As Integer
        Dim ax_dx, ax_Yzoom As Double
        ' Axis gizmo: find the extent of the projected origin and axis ends.
        xmax = SLAM_Axis_x(0) : xmin = xmax
        ymax = SLAM_Axis_y(0) : ymin = ymax
        For i = 1 To 3
            If SLAM_Axis_x(i) < xmin Then
                xmin = SLAM_Axis_x(i)
            ElseIf SLAM_Axis_x(i) > xmax Then
                xmax = SLAM_Axis_x(i)
            End If
            If SLAM_Axis_y(i) < ymin Then
                ymin = SLAM_Axis_y(i)
            ElseIf SLAM_Axis_y(i) > ymax Then
                ymax = SLAM_Axis_y(i)
            End If
        Next
        ' The larger extent is scaled to 64 pixels, and the other uses the ratio of ZoomX to
        ' ZoomY, which is 1 after SlamLoad. Example: an x extent of 1.0 and a y extent of 0.5 give
        ' 64 pixels per unit on both axes, so the gizmo spans 64 by 32 pixels.
        If ymax - ymin > xmax - xmin Then
            ax_Yzoom = 64 / (ymax - ymin)
            ax_dx = ZoomX * ax_Yzoom / ZoomY
        Else
            ax_dx = 64 / (xmax - xmin)
            ax_Yzoom = ZoomY * ax_dx / ZoomX
        End If
        ' The gizmo's lowest point sits 30 pixels above the bottom and its leftmost point 20
        ' pixels from the left; y is flipped because pixel rows grow downward.
        ax_dy = bit.Height - 30
        For i = 0 To 3
            ST(i).X = 20 + (SLAM_Axis_x(i) - xmin) * ax_dx
            ST(i).Y = ax_dy - (SLAM_Axis_y(i) - ymin) * ax_Yzoom
        Next
        For i = 1 To 3
            g.DrawLine(Pens.Black, ST(0), ST(i))
        Next
        g.DrawString("x", Me.Font, SB_B, ST(1))
        g.DrawString("y", Me.Font, SB_B, ST(2))
        g.DrawString("z", Me.Font, SB_B, ST(3))
        g.Dispose()
        ' The previous image is disposed before the new bitmap replaces it, so repeated redraws do
        ' not keep old bitmaps alive.
        If PictureBox_obj.Image IsNot Nothing Then PictureBox_obj.Image.Dispose()
        PictureBox_obj.Image = bit
    End Sub
    ''' <summary>
    ''' 单一坐标旋转计算
    ''' </summary>
    ''' <param name="angle">角度[0,90]</param>
    ''' <param name="x">第一坐标(输入)</param>
    ''' <param name="y">第二坐标(输入)</param>
    ''' <param name="dx">小二次方程系数(输出)</param>
    ''' <param name="dy">小二次方程系数(输出)</param>
    ''' <param name="dx2">小二次方程系数(输出)</param>
    ''' <param name="dy2">小二次方程系数(输出)</param>
    ''' <param name="d">半径</param>
    Private Sub SLAM_Rota(ByVal angle As Double, ByRef x As Double, ByRef y As Double, ByRef dx As Double, ByRef dy As Double, ByRef dx2 As Double, ByRef dy2 As Double, ByRef d As Double)
        Dim ad, a, b, c, t As Double
        ad = ModuleFun.math_cos(angle)
        ad *= Math.Sqrt(x * x + y * y) * d
        If System.Math.Abs(x) > System.Math.Abs(y) Then
            ad /= x
            a = y / x
            c = 1.0 + a * a
            b = -2.0 * a * ad
            a = ad * ad - d * d
            '
            t = b * b - 4.0 * c * a
            ' A negative discriminant means no real root; all four outputs become zero.
            If t < 0.0 Then
                dx = 0.0 : dy = 0.0 : dx2 = 0.0 : dy2 = 0.0
                Exit Sub
            End If
            t = Math.Sqrt(t)
            ' dy and dy2 are the two roots; dx and dx2 are then taken as ad minus t times each
            ' root, with ad already divided by x.
            dy = (-b + t) / (c + c) : dy2 = (-b - t) / (c + c)
            dx = ad - t * dy : dx2 = ad - t * dy2
        Else
            ' Both inputs zero land in this branch, because |x| is not greater than |y|; the
            ' outputs are zeroed instead of dividing by y.
            If y = 0.0 Then
                dx = 0.0 : dy = 0.0 : dx2 = 0.0 : dy2 = 0.0
                Exit Sub
            End If
            ad /= y
            a = x / y
            c = 1.0 + a * a
            b = -2.0 * a * ad
            a = ad * ad - d * d
            '
            t = b * b - 4.0 * c * a
            If t < 0.0 Then
                dx = 0.0 : dy = 0.0 : dx2 = 0.0 : dy2 = 0.0
                Exit Sub
            End If
            t = Math.Sqrt(t)
            dx = (-b + t) / (c + c) : dx2 = (-b - t) / (c + c)
            dy = ad - t * dx : dy2 = ad - t * dx2
        End If
    End Sub
    ''' <summary>
    ''' Converts each visible point's view coordinates to pixels, and for IsKF sets its five pose
    ''' vertices too. The formulas are X = Draw_x + (xd − MinX)·ZoomX and Y = Draw_y + Draw_Height −
    ''' (yd − MinY)·ZoomY, flipping y so larger view values go up. Example: Draw_x 20, MinX −2,
    ''' ZoomX 50 and xd 1 give X = 170. Hidden points keep their old positions.
    ''' </summary>
    Private Sub SLAM_GetPoint()
        Dim i, j, v, Draw_y_Height As Integer
        Dim KFi As ClassDrawSLAM
        Draw_y_Height = Draw_Height + Draw_y
        For i = 1 To KF.Length - 1
            KFi = KF(i)
            v = KFi.xd.Length - 1
            For j = 0 To v
                If KFi.PointIsShow(j) = True Then
                    KFi.Point(j).X = Draw_x + (KFi.xd(j) - MinX) * ZoomX
                    KFi.Point(j).Y = Draw_y_Height - (KFi.yd(j) - MinY) * ZoomY
                End If
            Next
            If KFi.IsKF = True Then
                For j = 0 To v
                    If KFi.PointIsShow(j) = True Then
                        For k = 0 To 4
                            KFi.PosePoint(j, k).X = Draw_x + (KFi.Pose_x(j, k) - MinX) * ZoomX
                            KFi.PosePoint(j, k).Y = Draw_y_Height - (KFi.Pose_y(j, k) - MinY) * ZoomY
                        Next
                    End If
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Prepares the 3D viewer once at load. It builds the projection for the starting angles,
    ''' derives IsKF positions and pose squares, and fits the visibility box to all points. It then
    ''' projects each set, names and colours it, marks visibility, finds the projected window, fits
    ''' the zoom and computes pixel positions. The order matters: the box must be complete before
    ''' SLAM_SetShow, and SLAM_MaxMin must run before the zoom is computed.
    ''' </summary>
    Private Sub SlamLoad()
        Dim i As Integer
        Dim v, tmin, tmax As Double
        Dim juzhen(3, 3) As Double
        Dim tempd() As Double = New Double(1) {}
        Look3D_k1 = 30 : Look3D_k2 = 135
        juzhen = GetLookPosition(Look3D_k1, Look3D_k2) '获得旋转矩阵
        '
        tempd = Mul(juzhen, 0, 0, 0) : SLAM_Axis_x(0) = tempd(0) : SLAM_Axis_y(0) = tempd(1)
        tempd = Mul(juzhen, 1, 0, 0) : SLAM_Axis_x(1) = tempd(0) : SLAM_Axis_y(1) = tempd(1)
        tempd = Mul(juzhen, 0, 1, 0) : SLAM_Axis_x(2) = tempd(0) : SLAM_Axis_y(2) = tempd(1)
        tempd = Mul(juzhen, 0, 0, 1) : SLAM_Axis_x(3) = tempd(0) : SLAM_Axis_y(3) = tempd(1)
        ' Starts the box inverted at ±1e200, so the first set's extremes replace the bounds.
        SLAM_Max_x = -1.0E+200 : SLAM_Min_x = 1.0E+200
        SLAM_Max_y = -1.0E+200 : SLAM_Min_y = 1.0E+200
        SLAM_Max_z = -1.0E+200 : SLAM_Min_z = 1.0E+200
        For i = 1 To KF.Length - 1
            ' For IsKF sets the coordinates are first derived from R and T, and the pose squares
            ' are then built around them; other sets use x, y and z as supplied.
            If KF(i).IsKF = True Then SLAM_GetCenter(KF(i)) : SLAM_GetPoseRectangle(KF(i))
            '
            ' 求每个顶点坐标的最大最小值
            '
            GetMaxMin(KF(i).x, tmax, tmin)
            If tmax > SLAM_Max_x Then SLAM_Max_x = tmax
            If tmin < SLAM_Min_x Then SLAM_Min_x = tmin
            GetMaxMin(KF(i).y, tmax, tmin)
            If tmax > SLAM_Max_y Then SLAM_Max_y = tmax
            If tmin < SLAM_Min_y Then SLAM_Min_y = tmin
            GetMaxMin(KF(i).z, tmax, tmin)
            If tmax > SLAM_Max_z Then SLAM_Max_z = tmax
            If tmin < SLAM_Min_z Then SLAM_Min_z = tmin
            '
            SLAM_Mul(KF(i), juzhen)
            KF(i).Index = i - 1
            KF(i).IsShow = True
            ' Default names are the prefix KF or MP followed by the array index, such as KF3.
            ' Colours come from GetColor(i − 1) for centres and GetColor(99 + i) for line and pose
            ' pens, so set 1 gets red centres and the colour for 100 on its lines.
            If KF(i).IsKF = True Then KF(i).Name = "KF" + i.ToString Else KF(i).Name = "MP" + i.ToString
            KF(i).CenterSolidBrush = New SolidBrush(GetColor(i - 1))
            KF(i).PoseColorPen = New Pen(New SolidBrush(GetColor(99 + i)), 1.0)
            KF(i).LinePen = New Pen(New SolidBrush(GetColor(99 + i)), 1.0)
        Next
        ' Visibility is decided only after the box covers every set; with the full bounding box,
        ' every point starts visible.
        For i = 1 To KF.Length - 1
            SLAM_SetShow(KF(i))
        Next
        '
        '获取每个顶点在该窗体x,y的最大最小值
        '
        SLAM_MaxMin()
        v = MaxX - MinX
        ' A zero-width window is widened so the zoom below has a nonzero range: to ±1 around 0,
        ' otherwise by a tenth of MaxX on each side. For example, MaxX = MinX = 5 gives 4.5 to
        ' 5.5.
        If v = 0.0 Then
            v = Math.Abs(MaxX) : If v = 0.0 Then v = 1.0 Else v = MaxX / 10.0
            MaxX += v : MinX -= v
        End If
        v = MaxY - MinY
        If v = 0.0 Then
            v = Math.Abs(MaxY) : If v = 0.0 Then v = 1.0 Else v = MaxY / 10.0
            MaxY += v : MinY -= v
        End If
        '
        Draw_x = 20 : Draw_y = 20 : Draw_Height = PictureBox_obj.Height - 2 * Draw_y : Draw_Width = PictureBox_obj.Width - 2 * Draw_x
        ZoomX = Draw_Width / (MaxX - MinX) : ZoomY = Draw_Height / (MaxY - MinY)
        If ZoomX > ZoomY Then ZoomX = ZoomY Else ZoomY = ZoomX
        SLAM_GetPoint()
    End Sub

    ''' <summary>
    ''' Builds the viewer's context menu. A parameter submenu holds zoom entries that carry their
    ''' factor in ToolTipText, plus font, angle, plane-preset, range and range-correction entries.
    ''' Then comes one top-level item per set, whose ToolTipText is the set's KF index. It must run
    ''' after SlamLoad, because item texts use the set names.
    ''' </summary>
    Private Sub SLAMMentrip()
        '参数
        '缩放
        Dim t1 As ToolStripMenuItem
        Dim t2 As ToolStripMenuItem
        Dim t3 As ToolStripMenuItem
        t1 = New ToolStripMenuItem
        ContextMenuStrip1.Items.Add(t1)
        t1.Text = "参数"
        t2 = New ToolStripMenuItem
        t2.Text = "缩放"
        t1.DropDownItems.Add(t2)
        t3 = New ToolStripMenuItem
        t3.Text = "1000%"
        ' SLAM_Zoom reads this text as the multiplier, so the shown percentage and the ToolTipText
        ' must agree.
        t3.ToolTipText = "10.0"
        t2.DropDownItems.Add(t3)
        AddHandler t3.Click, AddressOf SLAM_Zoom
        t3 = New ToolStripMenuItem
        t3.Text = "500%"
        t3.ToolTipText = "5.0"
        t2.DropDownItems.Add(t3)
        AddHandler t3.Click, AddressOf SLAM_Zoom
        t3 = New ToolStripMenuItem
        t3.Text = "400%"
        t3.ToolTipText = "4.0"
        t2.DropDownItems.Add(t3)
        AddHandler t3.Click, AddressOf SLAM_Zoom
        t3 = New ToolStripMenuItem
        t3.Text = "200%"
        t3.ToolTipText = "2.0"
        t2.DropDownItems.Add(t3)
        AddHandler t3.Click, AddressOf SLAM_Zoom

        t3 = New ToolStripMenuItem
        t3.Text = "150%"
        t3.ToolTipText = "1.5"
        t2.DropDownItems.Add(t3)
        AddHandler t3.Click, AddressOf SLAM_Zoom

        t3 = New ToolStripMenuItem
        t3.Text = "125%"
        t3.ToolTipText = "1.25"
        t2.DropDownItems.Add(t3)
        AddHandler t3.Click, AddressOf SLAM_Zoom

        t3 = New ToolStripMenuItem
        t3.Text = "80%"
        t3.ToolTipText = "0.8"
        t2.DropDownItems.Add(t3)
        AddHandler t3.Click, AddressOf SLAM_Zoom

        t3 = New ToolStripMenuItem
        t3.Text = "64%"
        t3.ToolTipText = "0.64"
        t2.DropDownItems.Add(t3)
        AddHandler t3.Click, AddressOf SLAM_Zoom

        t3 = New ToolStripMenuItem
        t3.Text = "50%"
        t3.ToolTipText = "0.5"
        t2.DropDownItems.Add(t3)
        AddHandler t3.Click, AddressOf SLAM_Zoom

        t3 = New ToolStripMenuItem
        t3.Text = "25%"
        t3.ToolTipText = "0.25"
        t2.DropDownItems.Add(t3)
        AddHandler t3.Click, AddressOf SLAM_Zoom

        t3 = New ToolStripMenuItem
        t3.Text = "10%"
        t3.ToolTipText = "0.1"
        t2.DropDownItems.Add(t3)
        AddHandler t3.Click, AddressOf SLAM_Zoom
        '
        t2 = New ToolStripMenuItem
        ' Font entries: one for point IDs and one for legend labels.
        t2.Text = "字体"
        t1.DropDownItems.Add(t2)
        t3 = New ToolStripMenuItem
        t3.Text = "ID"
        t2.DropDownItems.Add(t3)
        AddHandler t3.Click, AddressOf SLAM_FontID
        t3 = New ToolStripMenuItem
        t3.Text = "标签"
        t2.DropDownItems.Add(t3)
        AddHandler t3.Click, AddressOf SLAM_FontLabel

        t2 = New ToolStripMenuItem
        ' Azimuth and elevation prompts, followed by fixed viewing presets that each set both
        ' angles.
        t2.Text = "方位角"
        t1.DropDownItems.Add(t2)
        AddHandler t2.Click, AddressOf SLAM_Angle1
        t2 = New ToolStripMenuItem
        t2.Text = "仰视角"
        t1.DropDownItems.Add(t2)
        AddHandler t2.Click, AddressOf SLAM_Angle2

        t2 = New ToolStripMenuItem
        t2.Text = "x-y平面"
        t1.DropDownItems.Add(t2)
        AddHandler t2.Click, AddressOf SLAM_XY
        t2 = New ToolStripMenuItem
        t2.Text = "x-z平面"
        t1.DropDownItems.Add(t2)
        AddHandler t2.Click, AddressOf SLAM_XZ
        t2 = New ToolStripMenuItem
        t2.Text = "y-z平面"
        t1.DropDownItems.Add(t2)
        AddHandler t2.Click, AddressOf SLAM_YZ
        t2 = New ToolStripMenuItem
        t2.Text = "xy-z平面"
        t1.DropDownItems.Add(t2)
        AddHandler t2.Click, AddressOf SLAM_XY_Z
        t2 = New ToolStripMenuItem
        t2.Text = "xz-y平面"
        t1.DropDownItems.Add(t2)
        AddHandler t2.Click, AddressOf SLAM_XZ_Y
        '
        t2 = New ToolStripMenuItem
        ' The projection range edits the 3D visibility box; range correction shifts the drawn
        ' points so their top-left extreme meets the margins.
        t2.Text = "投影范围"
        t1.DropDownItems.Add(t2)
        AddHandler t2.Click, AddressOf SLAM_TouYing
        t2 = New ToolStripMenuItem
        t2.Text = "范围纠正"
        t1.DropDownItems.Add(t2)
        AddHandler t2.Click, AddressOf SLAM_RangeFind

        Dim i As Integer
        For i = 1 To KF.Length - 1
            '
            t1 = New ToolStripMenuItem
            ContextMenuStrip1.Items.Add(t1)
            t1.Text = KF(i).Name
            t1.ToolTipText = i.ToString
            '
            t2 = New ToolStripMenuItem
            t2.Text = "名称"
            t1.DropDownItems.Add(t2)
            AddHandler t2.Click, AddressOf SLAM_Name
            '
            t2 = New ToolStripMenuItem
            t2.Text = "定位"
            t1.DropDownItems.Add(t2)
            AddHandler t2.Click, AddressOf SLAM_Find
            '
            If KF(i).IsKF = False Then
                '
                t2 = New ToolStripMenuItem
                ' Sets without IsKF get a whole-set hide toggle and single colour and size
                ' entries.
                t2.Text = "隐藏"
                t1.DropDownItems.Add(t2)
                AddHandler t2.Click, AddressOf SLAM_Hide
                '
                t2 = New ToolStripMenuItem
                t2.Text = "颜色"
                t1.DropDownItems.Add(t2)
                AddHandler t2.Click, AddressOf SLAM_CenterColor
                '
                t2 = New ToolStripMenuItem
                t2.Text = "大小"
                t1.DropDownItems.Add(t2)
                AddHandler t2.Click, AddressOf SLAM_CenterSize
                '
                t2 = New ToolStripMenuItem
                t2.Text = "显示ID"
                t1.DropDownItems.Add(t2)
                AddHandler t2.Click, AddressOf SLAM_ShowID
                '
                t2 = New ToolStripMenuItem
                t2.Text = "索引距离"
                t1.DropDownItems.Add(t2)
                AddHandler t2.Click, AddressOf SLAM_Distance
            Else
                ' IsKF sets get separate toggles, colours and sizes for centres, pose frames and
                ' the connecting line, and no whole-set hide entry.
                t2 = New ToolStripMenuItem
                t2.Text = "中心隐藏"
                t1.DropDownItems.Add(t2)
                AddHandler t2.Click, AddressOf SLAM_CenterHide
                '
                t2 = New ToolStripMenuItem
                t2.Text = "中心颜色"
                t1.DropDownItems.Add(t2)
                AddHandler t2.Click, AddressOf SLAM_CenterColor
                '
                t2 = New ToolStripMenuItem
                t2.Text = "中心大小"
                t1.DropDownItems.Add(t2)
                AddHandler t2.Click, AddressOf SLAM_CenterSize
                '
                t2 = New ToolStripMenuItem
                t2.Text = "朝向隐藏"
                t1.DropDownItems.Add(t2)
                AddHandler t2.Click, AddressOf SLAM_PoseHide
                '
                t2 = New ToolStripMenuItem
                t2.Text = "朝向颜色"
                t1.DropDownItems.Add(t2)
                AddHandler t2.Click, AddressOf SLAM_PoseColor
                '
                t2 = New ToolStripMenuItem
                t2.Text = "朝向大小"
                t1.DropDownItems.Add(t2)
                AddHandler t2.Click, AddressOf SLAM_PoseSize
                '
                t2 = New ToolStripMenuItem
                t2.Text = "朝向线宽"
                t1.DropDownItems.Add(t2)
                AddHandler t2.Click, AddressOf SLAM_PoseWidth
                '
                t2 = New ToolStripMenuItem
                t2.Text = "连线显示"
                t1.DropDownItems.Add(t2)
                AddHandler t2.Click, AddressOf SLAM_LineHide
                '
                t2 = New ToolStripMenuItem
                t2.Text = "连线颜色"
                t1.DropDownItems.Add(t2)
                AddHandler t2.Click, AddressOf SLAM_LineColor
                '
                t2 = New ToolStripMenuItem
                t2.Text = "连线线宽"
                t1.DropDownItems.Add(t2)
                AddHandler t2.Click, AddressOf SLAM_LineWidth
                '
                t1.DropDownItems.Add(New ToolStripSeparator)
                t2 = New ToolStripMenuItem
                t2.Text = "显示ID"
                t1.DropDownItems.Add(t2)
                AddHandler t2.Click, AddressOf SLAM_ShowID
                '
                t2 = New ToolStripMenuItem
                t2.Text = "索引距离"
                t1.DropDownItems.Add(t2)
                AddHandler t2.Click, AddressOf SLAM_Distance
            End If
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds the projection after Look3D_k1 or Look3D_k2 changes: it re-projects every set and
    ''' the gizmo, recomputes pixels and redraws. MinX, MinY and the zoom are kept, so the view
    ''' window is not refitted to the rotated scene. Visibility is unchanged because the 3D box is.
    ''' </summary>
    Private Sub SLAMChangeAngle()
        Dim juzhen(3, 3) As Double
        Dim tempd() As Double = New Double(1) {}
        juzhen = GetLookPosition(Look3D_k1, Look3D_k2) '获得旋转矩阵
        For i = 1 To KF.Length - 1
            SLAM_Mul(KF(i), juzhen)
        Next
        tempd = Mul(juzhen, 0, 0, 0) : SLAM_Axis_x(0) = tempd(0) : SLAM_Axis_y(0) = tempd(1)
        tempd = Mul(juzhen, 1, 0, 0) : SLAM_Axis_x(1) = tempd(0) : SLAM_Axis_y(1) = tempd(1)
        tempd = Mul(juzhen, 0, 1, 0) : SLAM_Axis_x(2) = tempd(0) : SLAM_Axis_y(2) = tempd(1)
        tempd = Mul(juzhen, 0, 0, 1) : SLAM_Axis_x(3) = tempd(0) : SLAM_Axis_y(3) = tempd(1)
        SLAM_GetPoint()
        SLAM_Draw()
    End Sub

    ''' <summary>
    ''' Shifts the drawn positions of all visible points so that their smallest pixel X and Y land
    ''' on Draw_x and Draw_y. Only Point entries change, not MinX or MinY, so the next SLAM_GetPoint
    ''' call replaces these positions with projected ones.
    ''' </summary>
    Private Sub SLAM_RangeFind(ByVal t As ToolStripMenuItem, ByVal e As EventArgs)
        Dim i, j As Integer
        Dim x, y As Integer '最小值
        Dim p As ClassDrawSLAM
        ' The first visible point seeds the minimum, and GoTo ab leaves both loops at once. With
        ' no visible point, the method returns without drawing.
        For i = 1 To KF.Length - 1
            p = KF(i)
            For j = 0 To p.xd.Length - 1
                If p.PointIsShow(j) = True Then
                    x = p.Point(j).X : y = p.Point(j).Y
                    GoTo ab
                End If
            Next
        Next
        Exit Sub
ab:     For i = 1 To KF.Length - 1
            p = KF(i)
            For j = 0 To p.xd.Length - 1
                If p.PointIsShow(j) = True Then
                    If p.Point(j).X < x Then x = p.Point(j).X
                    If p.Point(j).Y < y Then y = p.Point(j).Y
                End If
            Next
        Next
        ' Example: a minimum at (5, −30) with 20-pixel margins gives offsets −15 and −50, so every
        ' visible point moves 15 right and 50 down.
        x -= Draw_x : y -= Draw_y
        For i = 1 To KF.Length - 1
            p = KF(i)
            For j = 0 To p.xd.Length - 1
                If p.PointIsShow(j) = True Then
                    p.Point(j).X -= x : p.Point(j).Y -= y
                End If
            Next
        Next
        SLAM_Draw()
    End Sub

    ''' <summary>
    ''' Prompts for six comma-separated limits, ignoring spaces. Anything other than exactly six
    ''' parsable numbers leaves the box unchanged, and each min/max pair is swapped if entered in
    ''' reverse. Afterwards visibility, pixel positions and the image are refreshed, while the zoom
    ''' and view window stay as they were.
    ''' </summary>
    Private Sub SLAM_TouYing(ByVal t As ToolStripMenuItem, ByVal e As EventArgs)
        Dim n As String = "投影范围[MinX , MaxX , MinY , MaxY , MinZ , MaxZ]"
        Dim savedFont As Font = Me.Font
        Dim ta As String = ModuleFun.InputBoxStr(n, "投影范围", SLAM_Min_x.ToString + " , " + SLAM_Max_x.ToString + " , " + SLAM_Min_y.ToString + " , " + SLAM_Max_y.ToString + " , " + SLAM_Min_z.ToString + " , " + SLAM_Max_z.ToString, savedFont)
        Me.Font = savedFont
        Dim tb As String() = ta.Replace(" ", "").Split(",")
        Dim x1, x2, x3, x4, x5, x6 As Double
        Dim tv As Double
        If tb.Length <> 6 Then Exit Sub
        If Double.TryParse(tb(0), x1) = False OrElse Double.TryParse(tb(1), x2) = False OrElse Double.TryParse(tb(2), x3) = False OrElse Double.TryParse(tb(3), x4) = False OrElse Double.TryParse(tb(4), x5) = False OrElse Double.TryParse(tb(5), x6) = False Then Exit Sub
        ' Each single-line If runs all three colon-separated statements when its condition holds,
        ' swapping the pair.
        If x1 > x2 Then tv = x1 : x1 = x2 : x2 = tv
        If x3 > x4 Then tv = x3 : x3 = x4 : x4 = tv
        If x5 > x6 Then tv = x5 : x5 = x6 : x6 = tv
        SLAM_Min_x = x1 : SLAM_Min_y = x3 : SLAM_Min_z = x5
        SLAM_Max_x = x2 : SLAM_Max_y = x4 : SLAM_Max_z = x6
        For i = 1 To KF.Length - 1
            SLAM_SetShow(KF(i))
        Next
        SLAM_GetPoint()
        SLAM_Draw()
    End Sub


    ''' <summary>
    ''' Azimuth prompt: a parsable value that differs from the current one triggers SLAMChangeAngle;
    ''' other input is ignored.
    ''' </summary>
    Private Sub SLAM_Angle1(ByVal t As ToolStripMenuItem, ByVal e As EventArgs)
        Dim l As Double
        Dim n As String = "方位角(角度)"
        Dim savedFont As Font = Me.Font
        Dim ta As String = ModuleFun.InputBoxStr(n, "方位角", Look3D_k1.ToString(), savedFont)
        Me.Font = savedFont
        If Double.TryParse(ta, l) = True AndAlso Look3D_k1 <> l Then Look3D_k1 = l : SLAMChangeAngle()
    End Sub
    ''' <summary>
    ''' Redraws only if some visible set currently shows IDs, since the ID font affects nothing
    ''' else.
    ''' </summary>
    Private Sub SLAM_FontID(ByVal t As ToolStripMenuItem, ByVal e As EventArgs)
        Dim a As FontDialog = New FontDialog
        a.Font = SLAM_Font
        If a.ShowDialog = Windows.Forms.DialogResult.OK Then
            SLAM_Font = a.Font
            For i = 1 To KF.Length - 1
                If KF(i).IsShow = True And KF(i).IsShowID = True Then SLAM_Draw() : Exit For
            Next
        End If
    End Sub
    ''' <summary>
    ''' The legend rows depend on the label font's height, so SLAM_Getw must re-measure before the
    ''' redraw.
    ''' </summary>
    Private Sub SLAM_FontLabel(ByVal t As ToolStripMenuItem, ByVal e As EventArgs)
        Dim a As FontDialog = New FontDialog
        a.Font = SLAM_Font_Label
        If a.ShowDialog = Windows.Forms.DialogResult.OK Then
            SLAM_Font_Label = a.Font
            SLAM_Getw()
            SLAM_Draw()
        End If
    End Sub
    ''' <summary>
    ''' Shows the straight-line distance between two points of one set, computed from their 3D x, y
    ''' and z rather than projected positions. Example: (0, 0, 0) and (3, 4, 0) give 5. The variable
    ''' i first holds the set index and is then overwritten by the first parsed point index, after p
    ''' already refers to the set.
    ''' </summary>
    Private Sub SLAM_Distance(ByVal t As ToolStripMenuItem, ByVal e As EventArgs)
        Dim i As Integer = CInt(t.OwnerItem.ToolTipText)
        Dim p As ClassDrawSLAM = KF(i)
        Dim n As String = "输入两个索引号,其范围为[0," + (p.xd.Length - 1).ToString + "]"
        Dim savedFont As Font = Me.Font
        Dim ta As String = ModuleFun.InputBoxStr(n, t.Text, "0," + (p.xd.Length - 1).ToString, savedFont)
        Me.Font = savedFont
        ' Exactly two integers are required, and both must lie from 0 to the last point index;
        ' otherwise nothing is shown.
        Dim tb As String() = ta.Split(",")
        Dim i2 As Integer
        If tb.Length <> 2 Then Exit Sub
        If Integer.TryParse(tb(0), i) = False OrElse Integer.TryParse(tb(1), i2) = False Then Exit Sub
        If i >= 0 And i < p.xd.Length And i2 >= 0 And i2 < p.xd.Length Then
            Dim n1 As Double = (p.x(i) - p.x(i2)) ^ 2 + (p.y(i) - p.y(i2)) ^ 2 + (p.z(i) - p.z(i2)) ^ 2
            n1 = Math.Sqrt(n1)
            MessageBox.Show("索引" + i.ToString + "与索引" + i2.ToString + "相距 " + n1.ToString)
        End If
    End Sub
    ''' <summary>
    ''' Zooms about the cursor: the view point under MousePositionP is computed before scaling, and
    ''' MinX/MinY are then moved so the same point stays under the cursor. Example: Draw_x 20,
    ''' cursor X 220, ZoomX 10 and MinX 0 put view x 20 under the cursor. Factor 2 gives ZoomX 20
    ''' and MinX 20 − 200/20 = 10, and 20 + (20 − 10)·20 = 220 again.
    ''' </summary>
    Private Sub SLAM_Zoom(ByVal t As ToolStripMenuItem, ByVal e As EventArgs)

        Dim n As Double = t.ToolTipText
        Dim n2 As Double = ZoomX * n

        ' Refuses factors that would push ZoomX outside 1e-8 to 1e8.
        If n2 < 0.00000001 OrElse n2 > 100000000 Then Exit Sub
        Dim x As Double = (MousePositionP.X - Draw_x) / ZoomX + MinX
        Dim y As Double = (Draw_y + Draw_Height - MousePositionP.Y) / ZoomY + MinY
        ZoomX *= n : ZoomY *= n
        MinX = x - (MousePositionP.X - Draw_x) / ZoomX
        MinY = y - (Draw_y + Draw_Height - MousePositionP.Y) / ZoomY
        SLAM_GetPoint()
        SLAM_Draw()

    End Sub
    ''' <summary>
    ''' Elevation prompt, following the same rules as the azimuth prompt.
    ''' </summary>
    Private Sub SLAM_Angle2(ByVal t As ToolStripMenuItem, ByVal e As EventArgs)
        Dim l As Double
        Dim n As String = "仰视角(角度)"
        Dim savedFont As Font = Me.Font
        Dim ta As String = ModuleFun.InputBoxStr(n, "仰视角", Look3D_k2.ToString(), savedFont)
        Me.Font = savedFont
        If Double.TryParse(ta, l) = True AndAlso Look3D_k2 <> l Then Look3D_k2 = l : SLAMChangeAngle()
    End Sub
    ''' <summary>
    ''' The plane presets only set both angles and hand over to SLAMChangeAngle for projection and
    ''' redraw.
    ''' </summary>
    Private Sub SLAM_XZ(ByVal t As ToolStripMenuItem, ByVal e As EventArgs)
        Look3D_k2 = 0.0 : Look3D_k1 = 0.0 : SLAMChangeAngle()
    End Sub
    Private Sub SLAM_XY(ByVal t As ToolStripMenuItem, ByVal e As EventArgs)
        Look3D_k2 = 90.0 : Look3D_k1 = 0.0 : SLAMChangeAngle()
    End Sub
    Private Sub SLAM_YZ(ByVal t As ToolStripMenuItem, ByVal e As EventArgs)
        Look3D_k2 = 0.0 : Look3D_k1 = 90.0 : SLAMChangeAngle()
    End Sub
    Private Sub SLAM_XZ_Y(ByVal t As ToolStripMenuItem, ByVal e As EventArgs)
        Look3D_k2 = 45.0 : Look3D_k1 = -135.0 : SLAMChangeAngle()
    End Sub
    Private Sub SLAM_XY_Z(ByVal t As ToolStripMenuItem, ByVal e As EventArgs)
        Look3D_k2 = 135.0 : Look3D_k1 = 30.0 : SLAMChangeAngle()
    End Sub

    ''' <summary>
    ''' This and the toggles below flip one of the set's flags, rename the menu entry to the
    ''' opposite action and redraw.
    ''' </summary>
    Private Sub SLAM_CenterHide(ByVal t As ToolStripMenuItem, ByVal e As EventArgs)
        Dim i As Integer = CInt(t.OwnerItem.ToolTipText)
        Dim p As ClassDrawSLAM = KF(i)
        p.IsDrawKF = Not p.IsDrawKF
        If p.IsDrawKF = True Then t.Text = "中心隐藏" Else t.Text = "中心显示"
        SLAM_Draw()
    End Sub

    Private Sub SLAM_PoseHide(ByVal t As ToolStripMenuItem, ByVal e As EventArgs)
        Dim i As Integer = CInt(t.OwnerItem.ToolTipText)
        Dim p As ClassDrawSLAM = KF(i)
        p.IsDrawPose = Not p.IsDrawPose
        If p.IsDrawPose = True Then t.Text = "朝向隐藏" Else t.Text = "朝向显示"
        SLAM_Draw()
    End Sub

    Private Sub SLAM_LineHide(ByVal t As ToolStripMenuItem, ByVal e As EventArgs)
        Dim i As Integer = CInt(t.OwnerItem.ToolTipText)
        Dim p As ClassDrawSLAM = KF(i)
        p.IsShowLine = Not p.IsShowLine
        If p.IsShowLine = True Then t.Text = "连线隐藏" Else t.Text = "连线显示"
        SLAM_Draw()
    End Sub

    ''' <summary>
    ''' Accepts whole widths from 1 to 10 that differ from the current one; i is reused for the
    ''' parsed width after the set is located.
    ''' </summary>
    Private Sub SLAM_LineWidth(ByVal t As ToolStripMenuItem, ByVal e As EventArgs)
        Dim i As Integer = CInt(t.OwnerItem.ToolTipText)
        Dim p As ClassDrawSLAM = KF(i)
        Dim n As String = "更改显示大小[1,10]"
        Dim savedFont As Font = Me.Font
        Dim ta As String = ModuleFun.InputBoxStr(n, "线宽", p.LinePen.Width.ToString, savedFont)
        Me.Font = savedFont
        If Integer.TryParse(ta, i) = True Then
            If i > 0 And i <= 10 And i <> p.LinePen.Width Then
                p.LinePen.Width = i
                If p.IsShowLine = True Then SLAM_Draw()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Redraws only when the set is visible, because hidden sets draw no IDs.
    ''' </summary>
    Private Sub SLAM_ShowID(ByVal t As ToolStripMenuItem, ByVal e As EventArgs)
        Dim i As Integer = CInt(t.OwnerItem.ToolTipText)
        Dim p As ClassDrawSLAM = KF(i)
        p.IsShowID = Not p.IsShowID
        If p.IsShowID = True Then t.Text = "隐藏ID" Else t.Text = "显示ID"
        If p.IsShow = True Then SLAM_Draw()
    End Sub


    ''' <summary>
    ''' Changes the pen in place, and redraws only when the connecting line is shown.
    ''' </summary>
    Private Sub SLAM_LineColor(ByVal t As ToolStripMenuItem, ByVal e As EventArgs)
        Dim i As Integer = CInt(t.OwnerItem.ToolTipText)
        Dim p As ClassDrawSLAM = KF(i)
        Dim b As ColorDialog = New ColorDialog
        b.Color = p.LinePen.Color
        If b.ShowDialog = Windows.Forms.DialogResult.OK Then
            p.LinePen.Color = b.Color
            If p.IsShowLine = True Then SLAM_Draw()
        End If
    End Sub

    ''' <summary>
    ''' Hiding a set keeps its legend row; SLAM_Draw skips only its points and lines.
    ''' </summary>
    Private Sub SLAM_Hide(ByVal t As ToolStripMenuItem, ByVal e As EventArgs)
        Dim i As Integer = CInt(t.OwnerItem.ToolTipText)
        Dim p As ClassDrawSLAM = KF(i)
        p.IsShow = Not p.IsShow
        If p.IsShow = True Then t.Text = "隐藏" Else t.Text = "显示"
        SLAM_Draw()
    End Sub
    ''' <summary>
    ''' The entered text becomes the set name without checks; the set's top-level menu item and the
    ''' legend measurement follow it.
    ''' </summary>
    Private Sub SLAM_Name(ByVal t As ToolStripMenuItem, ByVal e As EventArgs)
        Dim i As Integer = CInt(t.OwnerItem.ToolTipText)
        Dim p As ClassDrawSLAM = KF(i)
        Dim n As String = "更改名称"
        Dim savedFont As Font = Me.Font
        Dim ta As String = ModuleFun.InputBoxStr(n, "名称", p.Name, savedFont)
        Me.Font = savedFont
        p.Name = ta
        t.OwnerItem.Text = ta
        SLAM_Getw()
        SLAM_Draw()
    End Sub
    ''' <summary>
    ''' Starts marking mode for one visible point. It records the set and point index, switches
    ''' DrawType to 5, snapshots the current image into SlamBit and sets RunMouse, so MouseMove
    ''' draws a line from the point to the cursor. Hidden points and out-of-range indices are
    ''' refused with a message; unparsable input does nothing.
    ''' </summary>
    Private Sub SLAM_Find(ByVal t As ToolStripMenuItem, ByVal e As EventArgs)
        Dim i As Integer = CInt(t.OwnerItem.ToolTipText)
        Dim p As ClassDrawSLAM = KF(i)
        Dim n As String = "输入定位索引[0," + (p.Point.Length - 1).ToString + "]"
        Dim savedFont As Font = Me.Font
        Dim ta As String = ModuleFun.InputBoxStr(n, "定位", "0", savedFont)
        Me.Font = savedFont
        If Integer.TryParse(ta, i) = True Then
            If i >= 0 And i < p.Point.Length Then
                If p.PointIsShow(i) = False Then MessageBox.Show("指定索引不在显示范围内") : Exit Sub
                SLAM_Add_KF_Index_i = CInt(t.OwnerItem.ToolTipText)
                SLAM_Add_KF_Index_j = i
                DrawType = 5
                Me.Cursor = Cursors.Default
                SlamBit = New Bitmap(PictureBox_obj.Image)
                RunMouse = True
            Else
                MessageBox.Show("索引范围有误")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Accepts whole sizes from 2 to 40. The redraw is skipped when the set is hidden or, for IsKF
    ''' sets, when their centres are hidden.
    ''' </summary>
    Private Sub SLAM_CenterSize(ByVal t As ToolStripMenuItem, ByVal e As EventArgs)
        Dim i As Integer = CInt(t.OwnerItem.ToolTipText)
        Dim p As ClassDrawSLAM = KF(i)
        Dim n As String = "更改显示大小[2,40]"
        Dim savedFont As Font = Me.Font
        Dim ta As String = ModuleFun.InputBoxStr(n, "大小", p.CenterSize.ToString, savedFont)
        Me.Font = savedFont
        If Integer.TryParse(ta, i) = True Then
            If i > 1 And i <= 40 And i <> p.CenterSize Then
                p.CenterSize = i
                If p.IsShow = True Then
                    If p.IsKF = False Then
                        SLAM_Draw()
                    Else
                        If p.IsDrawKF = True Then SLAM_Draw()
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Pose frame width from 1 to 10; it redraws only when the frame is shown.
    ''' </summary>
    Private Sub SLAM_PoseWidth(ByVal t As ToolStripMenuItem, ByVal e As EventArgs)
        Dim i As Integer = CInt(t.OwnerItem.ToolTipText)
        Dim p As ClassDrawSLAM = KF(i)
        Dim n As String = "更改显示大小[1,10]"
        Dim savedFont As Font = Me.Font
        Dim ta As String = ModuleFun.InputBoxStr(n, "线宽", p.PoseColorPen.Width.ToString, savedFont)
        Me.Font = savedFont
        If Integer.TryParse(ta, i) = True Then
            If i > 0 And i <= 10 And i <> p.PoseColorPen.Width Then
                p.PoseColorPen.Width = i
                If p.IsDrawPose = True Then SLAM_Draw()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the pose squares at the new size and re-projects the set with the current angles.
    ''' It then converts the pose vertices of visible points to pixels with the same formula as
    ''' SLAM_GetPoint, leaving other sets untouched.
    ''' </summary>
    Private Sub SLAM_PoseSize(ByVal t As ToolStripMenuItem, ByVal e As EventArgs)
        Dim i As Integer = CInt(t.OwnerItem.ToolTipText)
        Dim p As ClassDrawSLAM = KF(i)
        Dim n As String = "更改面框大小> 0.0"
        Dim v As Double
        Dim savedFont As Font = Me.Font
        Dim ta As String = ModuleFun.InputBoxStr(n, "大小", p.PoseSize.ToString, savedFont)
        Me.Font = savedFont
        If Double.TryParse(ta, v) = True Then
            ' Only positive sizes that differ from the current one are applied.
            If v > 0.0 And v <> p.PoseSize Then
                p.PoseSize = v
                SLAM_GetPoseRectangle(p)
                Dim juzhen(3, 3) As Double
                juzhen = GetLookPosition(Look3D_k1, Look3D_k2) '获得旋转矩阵
                SLAM_Mul(p, juzhen)
                If p.IsKF = True Then
                    Dim j, y As Integer
                    y = Draw_y + Draw_Height
                    For i = 0 To p.xd.Length - 1
                        If p.PointIsShow(i) = True Then
                            For j = 0 To 4
                                p.PosePoint(i, j).X = Draw_x + (p.Pose_x(i, j) - MinX) * ZoomX
                                p.PosePoint(i, j).Y = y - (p.Pose_y(i, j) - MinY) * ZoomY
                            Next
                        End If
                    Next
                End If
                If p.IsDrawPose = True Then
                    SLAM_Draw()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mutates the set's own brush, which SlamLoad created per set, so other sets keep their
    ''' colours.
    ''' </summary>
    Private Sub SLAM_CenterColor(ByVal t As ToolStripMenuItem, ByVal e As EventArgs)
        Dim i As Integer = CInt(t.OwnerItem.ToolTipText)
        Dim p As ClassDrawSLAM = KF(i)
        Dim b As ColorDialog = New ColorDialog
        b.Color = p.CenterSolidBrush.Color
        If b.ShowDialog = Windows.Forms.DialogResult.OK Then
            p.CenterSolidBrush.Color = b.Color
            If p.IsShow = True Then
                If p.IsKF = True Then
                    If p.IsDrawKF = True Then SLAM_Draw()
                Else
                    SLAM_Draw()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Pose frame colour; the view is redrawn only when the frame is shown.
    ''' </summary>
    Private Sub SLAM_PoseColor(ByVal t As ToolStripMenuItem, ByVal e As EventArgs)
        Dim i As Integer = CInt(t.OwnerItem.ToolTipText)
        Dim p As ClassDrawSLAM = KF(i)
        Dim b As ColorDialog = New ColorDialog
        b.Color = p.PoseColorPen.Color
        If b.ShowDialog = Windows.Forms.DialogResult.OK Then
            p.PoseColorPen.Color = b.Color
            If p.IsDrawPose = True Then SLAM_Draw()
        End If
    End Sub
    ''' <summary>
    ''' Default set colours: fixed colours for 0 to 4 (centres of the first five sets) and for 100
    ''' to 104 (their line and pose pens), and a formula for any other k. For the non-negative k
    ''' that SlamLoad passes, Mod 255 keeps each component from 0 to 254. Example: k = 5 gives red
    ''' 56, green 35, blue 170.
    ''' </summary>
    Private Function GetColor(ByVal k As Integer) As Color
        Select Case k
            Case 0 : Return Color.FromArgb(255, 0, 0)
            Case 1 : Return Color.FromArgb(0, 0, 255)
            Case 2 : Return Color.FromArgb(0, 200, 0)
            Case 3 : Return Color.FromArgb(200, 50, 150)
            Case 4 : Return Color.FromArgb(30, 107, 111)
            Case 100 : Return Color.FromArgb(255, 0, 125)
            Case 101 : Return Color.FromArgb(0, 125, 255)
            Case 102 : Return Color.FromArgb(125, 200, 0)
            Case 103 : Return Color.FromArgb(100, 60, 150)
            Case 104 : Return Color.FromArgb(90, 115, 115)
            Case Else
                Dim v As Integer = ((k + 765) * 7) Mod 255
                Dim t1 As Integer = (k * 11 + 256) Mod 255
                Dim t2 As Integer = (k * 131 + k * k) Mod 255
                Return Color.FromArgb(t1, v, t2)
        End Select
    End Function
    ''' <summary>
    ''' Builds the 4×4 matrix used by Mul from two angles in degrees, converted to radians and
    ''' passed to ModuleFun.math_sin and math_cos. Row 0 is (ca, sb, 0) and row 1 is (−sa·sb, sa·ca,
    ''' cb), where sa and cb come from frontz and sb and ca from topz. Mul reads only rows 0 and 1,
    ''' whose fourth entries stay 0, so the projection has no offset.
    ''' </summary>
    Private Function GetLookPosition(ByVal frontz As Double, ByVal topz As Double) As Double(,)
        Dim u As Double(,) = New Double(3, 3) {}
        Dim ca, cb, sa, sb As Double
        frontz = frontz * Math.PI / 180.0 : topz = topz * Math.PI / 180.0
        sa = ModuleFun.math_sin(frontz) : cb = ModuleFun.math_cos(frontz) : sb = ModuleFun.math_sin(topz) : ca = ModuleFun.math_cos(topz)
        u(0, 0) = ca : u(0, 1) = sb : u(1, 0) = -sa * sb : u(1, 1) = sa * ca : u(1, 2) = cb : u(2, 0) = cb * sb : u(2, 1) = -cb * ca : u(2, 2) = sa
        u(3, 3) = 1.0
        Return u
    End Function
    ''' <summary>
    ''' Returns the first two rows of k applied to (x, y, z, 1): the 2D view coordinates of a 3D
    ''' point. Example: rows (1, 0, 0, 0) and (0, 0, 1, 0) map (2, 5, 7) to (2, 7).
    ''' </summary>
    Private Function Mul(ByVal k As Double(,), ByVal x As Double, ByVal y As Double, ByVal z As Double) As Double()
        Return New Double(1) {k(0, 0) * x + k(0, 1) * y + k(0, 2) * z + k(0, 3), k(1, 0) * x + k(1, 1) * y + k(1, 2) * z + k(1, 3)}
    End Function
#End Region
    ''' <summary>
    ''' Shortens a value for the tree-map colour-bar captions by working on its ToString text. Texts
    ''' under six characters are returned unchanged, and long whole numbers keep three significant
    ''' digits in exponent form (1234567 becomes 1.23E6, that is 1230000). Decimals above 1000 are
    ''' rounded up to a whole number (1234.4 becomes 1235), and smaller decimals are cut to five
    ''' characters (3.14159 becomes 3.141, 0.000012 becomes 0).
    ''' </summary>
    Private Function GetStr(ByVal v As Double) As Double
        Dim t As String = v.ToString
        If t.Length < 6 Then Return CDbl(t)
        Dim x As Integer = 0
        If v >= 0.0 Then
            If t.IndexOf(".") = -1 Then
                x = 0
                ' Divides by 10 until the value is below 10, counting the steps in x as the
                ' exponent.
                While v >= 10
                    v /= 10.0
                    x += 1
                End While
                t = v.ToString + "000"
                t = Mid(t, 1, 4) + "E" + x.ToString
                Return CDbl(t)
            Else
                If v > 1000.0 Then
                    ' Assigning to the Integer rounds to nearest; adding 1 when that rounded down
                    ' gives the ceiling.
                    x = v
                    If x < v Then x += 1
                    Return x.ToString
                Else
                    t = t + "00000"
                    t = Mid(t, 1, 5)
                    If CDbl(t) = 0.0 Then Return 0.0
                End If
            End If
            Return CDbl(t)
        Else
            ' Negative values recurse on the magnitude, and the sign is put back unless the result
            ' text is 0.
            t = GetStr(-v)
            If t <> "0" Then t = "-" + t
            Return CDbl(t)
        End If

    End Function
    ''' <summary>
    ''' Redraws whatever the current mode shows. Mode 3 draws nothing here, and mode 5 matches no
    ''' case, so a redraw request during marking mode draws nothing.
    ''' </summary>
    Private Sub DrawALL()
        Select Case DrawType
            Case 0
                DrawBar()
            Case 1
                DrawArea()
            Case 2
                DrawMatrixArea()
            Case 3  'ImageViewer 直接调用ArrowBar
            Case 4  'SLAM查看
                SLAM_Draw()
        End Select
    End Sub
#Region "矩阵树"
    ''' <summary>
    ''' Prepares tree-map data. A selection sort puts BarUp_Y into descending order and moves the
    ''' matching YLabel entries along. It then sums the values into MaxY, trims the labels, sets the
    ''' colour scale for GetColor(Double) and hides menu items that do not apply to the tree map.
    ''' YLabel needs at least as many entries as BarUp_Y.
    ''' </summary>
    Public Sub InitDrawMatrixTree()
        '重新排序 使所有数据按降序
        Dim v As Double
        Dim i, j, k As Integer
        i = BarUp_Y.Length - 1
        Dim a As String
        For j = 0 To i
            k = j
            For Value = j + 1 To i
                If BarUp_Y(Value) > BarUp_Y(k) Then k = Value
            Next
            If k <> j Then
                v = BarUp_Y(j) : BarUp_Y(j) = BarUp_Y(k) : BarUp_Y(k) = v
                a = YLabel(j) : YLabel(j) = YLabel(k) : YLabel(k) = a
            End If
        Next
        MaxY = 0 '统计每个级别所占大小
        For j = 0 To i
            MaxY += BarUp_Y(j)
            YLabel(j) = Trim(YLabel(j))
        Next
        ' After sorting, index 0 is the largest value and the last index the smallest. MaxX
        ' becomes 1280 (&H500) divided by the value span, so GetColor spreads the span over 1280
        ' colour steps, and equal values get span 1. Example: values from 50 down to 10 give MaxX
        ' = 32.
        MaxX = BarUp_Y(0) : MinX = BarUp_Y(i)
        If MaxX = MinX Then MaxX = MinX + 1
        MaxX = &H500 / (MaxX - MinX)
        颜色ToolStripMenuItem.Visible = False
        ToolStripMenuItem5.Visible = False
        ToolStripMenuItem7.Visible = False
        ToolStripMenuItem6.Visible = False
        ToolStripMenuItem1.Visible = False
        ToolStripMenuItem2.Visible = False
        刻度ToolStripMenuItem.Text = "标签"
    End Sub
#End Region
    ''' <summary>
    ''' Maps a tree-map value to a colour. v = (z − MinX)·MaxX runs from 0 at the smallest value to
    ''' about 1280 at the largest, and each 256-step band fades one channel: yellow, green, cyan,
    ''' blue, magenta, then red. Example: the midpoint value gives v = 640, which falls in the third
    ''' band as (0, 127, 255). Values below the scale clamp to yellow, and values past the last band
    ''' clamp at red.
    ''' </summary>
    Private Function GetColor(ByVal z As Double) As SolidBrush
        Dim v As Integer = (z - MinX) * MaxX
        If v < 0 Then v = 0
        If v <= 255 Then Return New SolidBrush(Color.FromArgb(255 - v, 255, 0))
        v -= &H100
        If v <= 255 Then Return New SolidBrush(Color.FromArgb(0, 255, v))
        v -= &H100
        If v <= 255 Then Return New SolidBrush(Color.FromArgb(0, 255 - v, 255))
        v -= &H100
        If v <= 255 Then Return New SolidBrush(Color.FromArgb(v, 0, 255))
        v -= &H100
        If v >= 255 Then v = 255
        Return New SolidBrush(Color.FromArgb(255, 0, 255 - v))
    End Function
    ''' <summary>
    ''' Draws the tree map: a title, the rectangle layout over the left area, and on the right a
    ''' 60-pixel colour bar of 50 slices. The bar runs from the largest value at the top to the
    ''' smallest at the bottom and is captioned with both values through GetStr. It expects
    ''' InitDrawMatrixTree to have sorted the data and set MaxY to the total.
    ''' </summary>
    Private Sub DrawMatrixArea()
        Dim bitmap1 As Bitmap = New Bitmap(PictureBox_obj.Width, PictureBox_obj.Height)
        Dim g1 As Graphics = Graphics.FromImage(bitmap1)
        SetHQForGraph(g1)
        Dim count As Integer
        Dim dy As Double
        Dim len, start_x, start_y As Integer
        Dim start_h As Integer
        Dim st As StringFormat = New StringFormat
        st.Alignment = StringAlignment.Center
        Dim st_Hight2 As Integer = g1.MeasureString("m", ValueFont).Height \ 2
        g1.Clear(ColorBack)
        Dim i As Integer = BarUp_Y.Length - 1
        Dim j As Integer = 0
        start_x = 20
        Dim Bar_start_y As Integer
        Dim title_hight As Integer
        ' With a title, the layout starts below a line of AxisFont text plus two 10-pixel gaps.
        If Title = "" Then
            start_y = 20
            title_hight = start_y
        Else
            start_y = 10 + g1.MeasureString("m", AxisFont).Height + 10
            title_hight = start_y
        End If

        ' Layout area: 20-pixel margins on the left and bottom, and on the right 20 more plus 60
        ' for the colour-bar column. The total value MaxY is spread over this rectangle.
        len = bitmap1.Width - start_x - start_x - 60
        start_h = bitmap1.Height - start_y - 20
        dy = MaxY
        If Title <> "" Then g1.DrawString(Title, AxisFont, Brushes.Black, start_x + len \ 2, 10, st)
        DrawMatrixArea_Call0(j, i, start_x, start_y, len, start_h, dy, g1, st, st_Hight2)
        st_Hight2 = g1.MeasureString("m", ValueFont2).Height \ 2
        ' The first and last values, which are the largest and smallest after sorting, caption the
        ' top and bottom of the colour bar.
        g1.DrawString(GetStr(BarUp_Y(0)), ValueFont2, Brushes.Black, bitmap1.Width - 40, title_hight, st)
        Bar_start_y = title_hight + (st_Hight2 * 2 + 5)
        Dim Bar_end_y As Integer = bitmap1.Height - 20 - 4 - st_Hight2 * 2
        g1.DrawString(GetStr(BarUp_Y(BarUp_Y.Length - 1)), ValueFont2, Brushes.Black, bitmap1.Width - 40, Bar_end_y + 6, st)
        '
        start_x = bitmap1.Width - 70 : len = 60
        start_y = Bar_start_y
        Dim by As Double = (BarUp_Y(0) - BarUp_Y(BarUp_Y.Length - 1)) / 50.0
        Dim v1 As Double = BarUp_Y(0)
        Dim dy2 As Double = (Bar_end_y - Bar_start_y) / 50.0
        start_h = dy2 + 1
        Dim dy3 As Double = Bar_start_y
        For count = 1 To 50
            start_y = dy3 : dy3 += dy2
            g1.FillRectangle(GetColor(v1), start_x, start_y, len, start_h)
            v1 -= by
        Next
        g1.Save()
        g1.Dispose()
        If PictureBox_obj.Image IsNot Nothing Then PictureBox_obj.Image.Dispose()
        PictureBox_obj.Image = bitmap1
    End Sub

    ''' <summary>
    ''' Splits the index range once and lays each part out with DrawMatrixArea_Call. Ranges where
    ''' End_i − Start_i &lt; 3 go straight to strip layout. If the first item holds at least half of
    ''' sum, it gets its own slice across the longer side and the rest fills the remainder.
    ''' Otherwise the items are cut after the prefix whose total comes closest to half of sum, and
    ''' the rectangle is divided along its longer side in proportion to the two totals.
    ''' </summary>
    Private Sub DrawMatrixArea_Call0(ByVal Start_i As Integer, ByVal End_i As Integer, _
                                 ByVal Draw_x0 As Integer, ByVal Draw_y0 As Integer, ByVal Draw_w0 As Integer, ByVal Draw_h0 As Integer, _
                                ByVal sum As Double, _
                                ByRef g As Graphics, _
                                ByRef st As StringFormat, ByRef st_Hight2 As Integer)
        If (End_i - Start_i) < 3 Then
            DrawMatrixArea_Call(Start_i, End_i, Draw_x0, Draw_y0, Draw_w0, Draw_h0, sum, g, st, st_Hight2)
            Exit Sub
        End If
        Dim index As Integer, Draw_w1 As Integer, Draw_h1 As Integer
        ' The first item is the largest because the data is sorted descending. Example: 200×100
        ' pixels with values 6, 2, 1, 1 (sum 10): 6 ≥ 5, so it takes a 120-pixel-wide slice, and
        ' the other three share the remaining 80×100.
        If BarUp_Y(Start_i) >= sum * 0.5 Then
            If Draw_w0 >= Draw_h0 Then
                Draw_w1 = Draw_w0 * BarUp_Y(Start_i) / sum
                g.FillRectangle(GetColor(BarUp_Y(Start_i)), Draw_x0, Draw_y0, Draw_w1, Draw_h0)
                g.DrawRectangle(Pens.Gray, Draw_x0, Draw_y0, Draw_w1, Draw_h0)
                If YLabel(Start_i) <> "" Then g.DrawString(YLabel(Start_i), ValueFont, Brushes.Black, Draw_x0 + Draw_w1 \ 2, Draw_y0 + Draw_h0 \ 2 - st_Hight2, st)
                Draw_x0 += Draw_w1
                Draw_w0 -= Draw_w1
                If Draw_w0 < 0 Then Draw_w0 = 0
            Else
                Draw_h1 = Draw_h0 * BarUp_Y(Start_i) / sum
                g.FillRectangle(GetColor(BarUp_Y(Start_i)), Draw_x0, Draw_y0, Draw_w0, Draw_h1)
                g.DrawRectangle(Pens.Gray, Draw_x0, Draw_y0, Draw_w0, Draw_h1)
                If YLabel(Start_i) <> "" Then g.DrawString(YLabel(Start_i), ValueFont, Brushes.Black, Draw_x0 + Draw_w0 \ 2, Draw_y0 + Draw_h1 \ 2 - st_Hight2, st)
                Draw_y0 += Draw_h1
                Draw_h0 -= Draw_h1
                If Draw_h0 < 0 Then Draw_h0 = 0
            End If
            index = Start_i + 1
            sum -= BarUp_Y(Start_i)
            DrawMatrixArea_Call(index, End_i, Draw_x0, Draw_y0, Draw_w0, Draw_h0, sum, g, st, st_Hight2)
            Exit Sub
        End If
        Dim i As Integer
        Dim dy_v As Double = 0.0
        Dim dy As Double, dy_p As Double, dy_e As Double
        Dim dy_p_v As Double, dy_i_v As Double
        Dim dy_p_p As Integer = -1
        ' Accumulates the prefix total until its distance from sum/2 starts to grow; dy_p_p is the
        ' last index before that point. Example: values 4, 3, 2, 1 give prefix totals 4 then 7 and
        ' distances 1 then 2, so the cut falls after the first item, with 4 of 10 on one side.
        dy_p = sum / 2.0
        dy = 1.0E+200
        For i = Start_i To End_i - 1
            dy_v += BarUp_Y(i)
            dy_e = Math.Abs(dy_v - dy_p)
            If dy_e > dy Then Exit For
            dy_p_p = i
            dy = dy_e
            dy_p_v = dy_v
        Next
        ' If the loop ran through End_i − 1 without the distance growing, the whole range is laid
        ' out as strips instead.
        If i = End_i OrElse dy_p_p = -1 Then DrawMatrixArea_Call(Start_i, End_i, Draw_x0, Draw_y0, Draw_w0, Draw_h0, sum, g, st, st_Hight2) : Exit Sub
        Dim Draw_x1, Draw_y1 As Integer, Draw_w2, Draw_h2 As Integer
        Dim Draw_x2, Draw_y2 As Integer, Draw_w22, Draw_h22 As Integer
        ' Side by side when wider than tall, stacked otherwise, with each part's extent
        ' proportional to its total: 4 of 10 of a 200-pixel width is 80 pixels.
        If Draw_w0 > Draw_h0 Then
            Draw_w1 = Draw_w0 * dy_p_v / sum
            Draw_x1 = Draw_x0 + Draw_w1 : Draw_y1 = Draw_y0
            Draw_w2 = Draw_w0 - Draw_w1 : If Draw_w2 < 0 Then Draw_w2 = 0
            Draw_h2 = Draw_h0
            '
            dy_i_v = sum - dy_p_v
            DrawMatrixArea_Call(Start_i, dy_p_p, Draw_x0, Draw_y0, Draw_w1, Draw_h0, dy_p_v, g, st, st_Hight2)
            DrawMatrixArea_Call(dy_p_p + 1, End_i, Draw_x1, Draw_y1, Draw_w2, Draw_h2, _
                                 dy_i_v, g, st, st_Hight2)
        Else
            Draw_h1 = Draw_h0 * dy_p_v / sum
            Draw_x2 = Draw_x0 : Draw_y2 = Draw_y0 + Draw_h1
            Draw_w22 = Draw_w0
            Draw_h22 = Draw_h0 - Draw_h1
            If Draw_h22 < 0 Then Draw_h22 = 0
            '
            dy_i_v = sum - dy_p_v
            DrawMatrixArea_Call(Start_i, dy_p_p, Draw_x0, Draw_y0, Draw_w0, Draw_h1, _
                                 dy_p_v, g, st, st_Hight2)
            DrawMatrixArea_Call(dy_p_p + 1, End_i, Draw_x2, Draw_y2, Draw_w22, Draw_h22, _
                                 dy_i_v, g, st, st_Hight2)
        End If
    End Sub
    ''' <summary>
    ''' Strip layout: each item except the last takes a slice of the remaining rectangle in
    ''' proportion to its share of the remaining sum. The slice is cut from the left when the
    ''' rectangle is wider than tall and from the top otherwise, re-checked per item, and the last
    ''' item fills what remains. Example: 200×100 with values 5, 3, 2: the first takes 100×100 from
    ''' the left. The remaining 100×100 is not wider than tall, so the second takes the top 3/5
    ''' (100×60) and the last fills 100×40.
    ''' </summary>
    Private Sub DrawMatrixArea_Call(ByVal Start_i As Integer, ByVal End_i As Integer, _
                                    ByVal Draw_x0 As Integer, ByVal Draw_y0 As Integer, ByVal Draw_w0 As Integer, ByVal Draw_h0 As Integer, _
                                    ByVal sum As Double, _
                                    ByRef g As Graphics, _
                                    ByRef st As StringFormat, ByRef st_Hight2 As Integer)
        Dim Draw_w1, Draw_h1 As Integer
        For i As Integer = Start_i To End_i
            If i < End_i Then
                If Draw_w0 > Draw_h0 Then
                    Draw_w1 = Draw_w0 * BarUp_Y(i) / sum
                    g.FillRectangle(GetColor(BarUp_Y(i)), Draw_x0, Draw_y0, Draw_w1, Draw_h0)
                    g.DrawRectangle(Pens.Gray, Draw_x0, Draw_y0, Draw_w1, Draw_h0)
                    ' Labels are centred in their rectangle; st_Hight2 is half the text height, so
                    ' the text's middle sits on the centre line.
                    If YLabel(i) <> "" Then g.DrawString(YLabel(i), ValueFont, Brushes.Black, Draw_x0 + Draw_w1 \ 2, Draw_y0 + Draw_h0 \ 2 - st_Hight2, st)
                    Draw_x0 += Draw_w1
                    Draw_w0 -= Draw_w1
                    If Draw_w0 < 0 Then Draw_w0 = 0
                Else
                    Draw_h1 = Draw_h0 * BarUp_Y(i) / sum
                    g.FillRectangle(GetColor(BarUp_Y(i)), Draw_x0, Draw_y0, Draw_w0, Draw_h1)
                    g.DrawRectangle(Pens.Gray, Draw_x0, Draw_y0, Draw_w0, Draw_h1)
                    If YLabel(i) <> "" Then g.DrawString(YLabel(i), ValueFont, Brushes.Black, Draw_x0 + Draw_w0 \ 2, Draw_y0 + Draw_h1 \ 2 - st_Hight2, st)
                    Draw_y0 += Draw_h1
                    Draw_h0 -= Draw_h1
                    If Draw_h0 < 0 Then Draw_h0 = 0
                End If
                ' Subtracting the drawn value keeps sum equal to the total still to place, so
                ' later shares are of the remaining area.
                sum -= BarUp_Y(i)
            Else
                g.FillRectangle(GetColor(BarUp_Y(i)), Draw_x0, Draw_y0, Draw_w0, Draw_h0)
                g.DrawRectangle(Pens.Gray, Draw_x0, Draw_y0, Draw_w0, Draw_h0)
                If YLabel(i) <> "" Then g.DrawString(YLabel(i), ValueFont, Brushes.Black, Draw_x0 + Draw_w0 \ 2, Draw_y0 + Draw_h0 \ 2 - st_Hight2, st)
            End If
        Next
    End Sub
#Region "绘制轴名称"

    ''' <summary>
    ''' Changing an axis name redraws only the bar and area charts, the modes that show axis names.
    ''' </summary>
    Private Sub 名称ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 名称ToolStripMenuItem.Click
        Dim ta As String = ModuleFun.InputBoxStr("设置横轴名称", "名称", XAxisName, Me.Font)
        If ta <> XAxisName Then
            XAxisName = ta
            Select Case DrawType : Case 0 : DrawBar() : Case 1 : DrawArea() : End Select
        End If
    End Sub
    Private Sub 名称ToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 名称ToolStripMenuItem1.Click
        Dim ta As String = ModuleFun.InputBoxStr("设置纵轴名称", "名称", YAxisName, Me.Font)
        If ta <> YAxisName Then
            YAxisName = ta
            Select Case DrawType : Case 0 : DrawBar() : Case 1 : DrawArea() : End Select
        End If
    End Sub
#End Region
#Region "条形图,区域图"

    ''' <summary>
    ''' While RunMouse is set in marking mode, a click returns DrawType to 4 and stops tracking; the
    ''' marking line stays in the image until the next redraw.
    ''' </summary>
    Private Sub PictureBox_obj_Click(ByVal sender As System.Object, e As EventArgs) Handles PictureBox_obj.Click
        If RunMouse = True Then
            If DrawType = 5 Then
                DrawType = 4
                RunMouse = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Redraws only when the bar chart is shown, the one mode that draws grid lines.
    ''' </summary>
    Private Sub updateDraw(ByVal isUpdate As Boolean)
        If DrawType = 0 Then
            Me.DrawBar()
        End If
    End Sub
    ''' <summary>
    ''' Toggles the grid and relabels the item with the opposite action.
    ''' </summary>
    Private Sub 隐藏ToolStripMenuItem_Click(ByVal sender As System.Object, e As EventArgs) Handles 隐藏ToolStripMenuItem.Click
        Me.isDrawGrid_ = Not Me.isDrawGrid_
        If Me.isDrawGrid_ = True Then
            隐藏ToolStripMenuItem.Text = "隐藏"
        Else
            隐藏ToolStripMenuItem.Text = "显示"
        End If
        updateDraw(True)
    End Sub

    ''' <summary>
    ''' Packed ARGB values are compared, so choosing the same colour causes no redraw.
    ''' </summary>
    Private Sub 颜色ToolStripMenuItem2_Click(ByVal sender As System.Object, e As EventArgs) Handles 颜色ToolStripMenuItem2.Click
        Dim myColorDialog As New ColorDialog()
        myColorDialog.Color = gridColorPen.Color
        If myColorDialog.ShowDialog() = DialogResult.OK Then
            If myColorDialog.Color.ToArgb() <> gridColorPen.Color.ToArgb() Then
                gridColorPen.Color = myColorDialog.Color
                updateDraw(Me.isDrawGrid_)
            End If
        End If
    End Sub

    Private Sub 线宽ToolStripMenuItem_Click(ByVal sender As System.Object, e As EventArgs) Handles 线宽ToolStripMenuItem.Click
        Dim w As Integer
        Dim inputStr As String = ModuleFun.InputBoxStr("范围[1,100]", "线宽", Me.gridColorPen.Width.ToString(), Me.Font)
        ' Accepts whole widths from 1 to 100 that differ from the current width.
        If Integer.TryParse(inputStr, w) AndAlso w > 0 And w <> Me.gridColorPen.Width And w < 101 Then
            Me.gridColorPen.Width = w
            updateDraw(Me.isDrawGrid_)
        End If
    End Sub
    ''' <summary>
    ''' Applies one of five line styles to the pen. DashPattern entries are dash and gap lengths in
    ''' multiples of the pen width, so {1, 2} is a one-unit dash followed by a two-unit gap. Type
    ''' values above 4 leave the pen unchanged.
    ''' </summary>
    Private Sub LineType(ByRef p As Pen, ByRef Type As Byte)
        Select Case Type
            Case 0 'Direct     —————
                p.DashStyle = Drawing2D.DashStyle.Solid
            Case 1 'Dot        — — 
                p.DashStyle = Drawing2D.DashStyle.Custom
                p.DashPattern = New Single() {1.0F, 2.0F}
            Case 2 'dash dot   — - — -
                p.DashStyle = Drawing2D.DashStyle.Custom
                p.DashPattern = New Single() {1.0F, 2.0F, 1.0F}
            Case 3 'Edge       - - - -
                p.DashStyle = Drawing2D.DashStyle.Custom
                p.DashPattern = New Single() {5.0F, 5.0F}
            Case 4 'dash dot   - -  - -
                p.DashStyle = Drawing2D.DashStyle.Custom
                p.DashPattern = New Single() {5.0F, 5.0F, 1.0F, 5.0F}
        End Select
    End Sub

    ''' <summary>
    ''' Makes the style items act like a radio group: every sibling under the same parent is enabled
    ''' and the chosen one disabled. The grid pen then gets the style and the bar chart is redrawn.
    ''' Each entry in the parent's drop-down must be a ToolStripMenuItem for the For Each loop
    ''' variable.
    ''' </summary>
    Private Sub GridCall(ByVal ty As Byte, ByRef obj As ToolStripMenuItem)
        Dim owner As Object = obj.OwnerItem
        For Each t2 As ToolStripMenuItem In owner.DropDownItems
            t2.Enabled = True
        Next
        obj.Enabled = False
        LineType(gridColorPen, ty)
        Me.updateDraw(Me.isDrawGrid_)

    End Sub
    Private Sub 直线ToolStripMenuItem_Click(ByVal sender As System.Object, e As EventArgs) Handles 直线ToolStripMenuItem.Click
        ' Each style item passes its LineType code, from 0 to 4.
        GridCall(0, sender)
    End Sub

    Private Sub 点线ToolStripMenuItem_Click(ByVal sender As System.Object, e As EventArgs) Handles 点线ToolStripMenuItem.Click
        GridCall(1, sender)
    End Sub

    Private Sub 短线段ToolStripMenuItem_Click(ByVal sender As System.Object, e As EventArgs) Handles 短线段ToolStripMenuItem.Click
        GridCall(2, sender)
    End Sub

    Private Sub 长线段ToolStripMenuItem_Click(ByVal sender As System.Object, e As EventArgs) Handles 长线段ToolStripMenuItem.Click
        GridCall(3, sender)
    End Sub

    Private Sub 线段点ToolStripMenuItem_Click(ByVal sender As System.Object, e As EventArgs) Handles 线段点ToolStripMenuItem.Click
        GridCall(4, sender)
    End Sub

    Private Sub PictureBox_obj_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_obj.MouseUp
        ' Releasing the button ends any drag or marking-line tracking and restores the cursor.
        RunMouse = False
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub PictureBox_obj_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_obj.MouseMove
        ' Records the cursor in client coordinates for SLAM_Zoom on every move. While RunMouse is
        ' set, it pans the view in mode 4 or draws the marking line in mode 5, each limited to one
        ' update per 88 ms of Environment.TickCount.
        MousePositionP.X = e.X : MousePositionP.Y = e.Y
        Dim tempbit As Bitmap, bg As Graphics
        If RunMouse = True Then
            Select Case DrawType
                Case 4
                    ' Setting MouseTime far ahead of any tick count makes moves delivered during
                    ' DoEvents and the redraw fail the time test and return, until MouseTime is
                    ' reset after the redraw.
                    If Environment.TickCount - MouseTime <= 4000 \ 45 Then Exit Sub
                    MouseTime = 10000000000000000.0
                    Application.DoEvents()
                    Dim i As Integer, j As Integer, di As Integer, dj As Integer
                    ' i and j are the total screen offset since the drag began. The window origin
                    ' moves opposite to the drag in x and with it in y, because pixel rows grow
                    ' downward. Example: dragging 50 pixels right with ZoomX 10 sets MinX to the
                    ' starting value minus 5.
                    i = MousePosition.X - Mouse_i : j = MousePosition.Y - Mouse_j
                    MinX = Mouse_x - i / ZoomX : MinY = Mouse_y + j / ZoomY
                    ' Rather than reprojecting, the stored pixel positions of centres and pose
                    ' vertices are moved by the change since the last redraw. This update, and the
                    ' advance of mouse_dx and mouse_dy, happen only when both differences are
                    ' nonzero.
                    di = i - mouse_dx : dj = j - mouse_dy
                    If di <> 0 And dj <> 0 Then
                        For m = 1 To KF.Length - 1
                            For k = 0 To KF(m).xd.Length - 1
                                KF(m).Point(k).X += di : KF(m).Point(k).Y += dj
                            Next
                            If KF(m).IsKF = True Then
                                For k = 0 To KF(m).xd.Length - 1
                                    KF(m).PosePoint(k, 0).X += di : KF(m).PosePoint(k, 0).Y += dj
                                    KF(m).PosePoint(k, 1).X += di : KF(m).PosePoint(k, 1).Y += dj
                                    KF(m).PosePoint(k, 2).X += di : KF(m).PosePoint(k, 2).Y += dj
                                    KF(m).PosePoint(k, 3).X += di : KF(m).PosePoint(k, 3).Y += dj
                                    KF(m).PosePoint(k, 4).X += di : KF(m).PosePoint(k, 4).Y += dj
                                Next
                            End If
                        Next
                        mouse_dx = i : mouse_dy = j
                        Me.SLAM_Draw()
                    End If
                    MouseTime = Environment.TickCount
                Case 5
                    ' The line is drawn on a new copy of SlamBit each time, so earlier lines
                    ' disappear; it starts at the chosen point's pixel position.
                    If Environment.TickCount - MouseTime > 4000 \ 45 Then
                        tempbit = New Bitmap(SlamBit)
                        bg = Graphics.FromImage(tempbit)
                        SetHQForGraph(bg)
                        bg.DrawLine(Pens.Black, KF(SLAM_Add_KF_Index_i).Point(SLAM_Add_KF_Index_j).X, KF(SLAM_Add_KF_Index_i).Point(SLAM_Add_KF_Index_j).Y, e.X, e.Y)
                        bg.Dispose()
                        If PictureBox_obj.Image IsNot Nothing Then PictureBox_obj.Image.Dispose()
                        PictureBox_obj.Image = tempbit
                        MouseTime = Environment.TickCount
                    End If
            End Select
        End If
    End Sub
    Private Sub PictureBox_obj_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_obj.MouseDown
        ' In mode 4, pressing a button starts a drag: it records the view origin and the screen
        ' cursor position and shows the move cursor. In other modes the press does nothing here.
        If DrawType = 4 Then
            Mouse_x = MinX : Mouse_y = MinY
            Mouse_i = MousePosition.X : Mouse_j = MousePosition.Y : mouse_dx = 0 : mouse_dy = 0
            Me.Cursor = Cursors.SizeAll
            RunMouse = True
            MouseTime = Environment.TickCount
        End If

    End Sub

    Private Sub ToolStripMenuItem3_Click(ByVal sender As Object, e As EventArgs) Handles ToolStripMenuItem3.Click
        ' Title prompt; any change redraws the current mode.
        Dim ta As String = ModuleFun.InputBoxStr("设置标题", "标题", Title, Me.Font)
        If ta <> Title Then Title = ta : DrawALL()
    End Sub

    Private Sub ToolStripMenuItem5_Click(ByVal sender As Object, e As EventArgs) Handles ToolStripMenuItem5.Click
        ' Toggles the top and right frame lines of the bar and area charts.
        IsAll = Not IsAll
        Select Case DrawType : Case 0 : DrawBar() : Case 1 : DrawArea() : End Select
    End Sub

    Private Sub 颜色ToolStripMenuItem1_Click(ByVal sender As Object, e As EventArgs) Handles 颜色ToolStripMenuItem1.Click
        Dim cd As ColorDialog = New ColorDialog
        ' Colour of the reference line drawn at LinePosition.
        cd.Color = LineColor.Color
        If cd.ShowDialog = Windows.Forms.DialogResult.OK Then
            LineColor.Color = cd.Color
            Select Case DrawType : Case 0 : DrawBar() : Case 1 : DrawArea() : End Select
        End If
    End Sub

    Private Sub 放大ToolStripMenuItem_Click(ByVal sender As Object, e As EventArgs) Handles 放大ToolStripMenuItem.Click
        Dim i As Integer
        ' Widens every bar by 25% in x units and redraws the bar chart; the shrink item multiplies
        ' by 0.8, the exact inverse factor.
        For i = 0 To BarY_X_Witdh.Length - 1
            BarY_X_Witdh(i) *= 1.25
        Next
        DrawBar()
    End Sub

    Private Sub 缩小ToolStripMenuItem_Click(ByVal sender As Object, e As EventArgs) Handles 缩小ToolStripMenuItem.Click
        Dim i As Integer
        For i = 0 To BarY_X_Witdh.Length - 1
            BarY_X_Witdh(i) *= 0.8
        Next
        DrawBar()
    End Sub
    Private Sub 标题ToolStripMenuItem_Click(ByVal sender As Object, e As EventArgs) Handles 标题ToolStripMenuItem.Click
        Dim a As FontDialog = New FontDialog
        a.Font = AxisFont
        ' Calls the resize handler directly, because the margins are measured with AxisFont and
        ' must be recomputed before redrawing.
        If a.ShowDialog = Windows.Forms.DialogResult.OK Then AxisFont = a.Font : Form_PlotBar_ResizeEnd(Nothing, Nothing)
    End Sub

    Private Sub 刻度ToolStripMenuItem_Click(ByVal sender As Object, e As EventArgs) Handles 刻度ToolStripMenuItem.Click
        Dim a As FontDialog = New FontDialog
        a.Font = ValueFont
        ' Same as the title font, for the tick and value font.
        If a.ShowDialog = Windows.Forms.DialogResult.OK Then ValueFont = a.Font : Form_PlotBar_ResizeEnd(Nothing, Nothing)
    End Sub
    Private Sub ToolStripMenuItem8_Click(ByVal sender As Object, e As EventArgs) Handles ToolStripMenuItem8.Click
        ' Edits tree-map labels as one comma-separated line, in the current sorted order. Extra
        ' entries are ignored, missing ones leave the remaining labels as they were, and blank
        ' input does nothing.
        Dim ta As String = YLabel(0), i As Integer
        Dim tb() As String, lenght As Integer
        For i = 1 To YLabel.Length - 1 : ta &= "," & YLabel(i) : Next
        ta = ModuleFun.InputBoxStr("输入对应标签,每个标签以逗号分隔", "标签", ta, Me.Font)
        If Trim(ta) <> "" Then
            tb = ta.Split(",") : lenght = tb.Length
            If lenght > YLabel.Length Then lenght = YLabel.Length
            lenght -= 1
            For i = 0 To lenght
                YLabel(i) = Trim(tb(i))
            Next
            DrawMatrixArea()
        End If
    End Sub

    Private Sub 标签ToolStripMenuItem_Click(ByVal sender As Object, e As EventArgs) Handles 标签ToolStripMenuItem.Click
        ' The x labels must be entered with exactly one entry per bar; any other count shows a
        ' message and changes nothing.
        Dim ta As String = XLabel(0), i As Integer
        For i = 1 To XLabel.Length - 1 : ta &= "," & XLabel(i) : Next
        ta = ModuleFun.InputBoxStr("以逗号分隔输入各个标签值", "标签", ta, Me.Font)
        If ta <> "" Then
            Dim tb() As String = ta.Split(",")
            If tb.Length <> XLabel.Length Then MessageBox.Show("标签个数有误") : Exit Sub
            For i = 0 To tb.Length - 1
                XLabel(i) = Trim(tb(i))
            Next
            Select Case DrawType : Case 0 : DrawBar() : Case 1 : DrawArea() : End Select
        End If
    End Sub

    Private Sub 标签ToolStripMenuItem1_Click(ByVal sender As Object, e As EventArgs) Handles 标签ToolStripMenuItem1.Click
        ' Same rule for the y tick labels. BarInit rebuilds these from the tick values, so edits
        ' last only until it runs again.
        Dim ta As String = YLabel(0), i As Integer
        For i = 1 To YLabel.Length - 1 : ta &= "," & YLabel(i) : Next
        ta = ModuleFun.InputBoxStr("以逗号分隔输入各个标签值", "标签", ta, Me.Font)
        If ta <> "" Then
            Dim tb() As String = ta.Split(",")
            If tb.Length <> YLabel.Length Then MessageBox.Show("标签个数有误") : Exit Sub
            For i = 0 To tb.Length - 1
                YLabel(i) = Trim(tb(i))
            Next
            Select Case DrawType : Case 0 : DrawBar() : Case 1 : DrawArea() : End Select
        End If
    End Sub

    Private Sub 位置ToolStripMenuItem_Click(ByVal sender As Object, e As EventArgs) Handles 位置ToolStripMenuItem.Click
        Dim a As Double
        ' Accepts any number that differs from the current position; a value outside the y range
        ' is stored but not drawn.
        Dim b As String = ModuleFun.InputBoxStr("界线位置", "位置", LinePosition.ToString, Me.Font)
        If Double.TryParse(b, a) = True AndAlso a <> LinePosition Then
            LinePosition = a
            Select Case DrawType : Case 0 : DrawBar() : Case 1 : DrawArea() : End Select
        End If
    End Sub
    Private Sub 保存ToolStripMenuItem_Click(ByVal sender As System.Object, e As EventArgs) Handles 保存ToolStripMenuItem.Click, PictureBox_obj.DoubleClick
        ' Also runs on a double-click of the picture. A name ending in .png, in any case, is saved
        ' as PNG, and anything else as JPEG.
        Dim a As SaveFileDialog = New SaveFileDialog
        a.Filter = "*.png|*.png|*.jpeg|*.jpeg"
        a.FileName = GetTimeString
        If a.ShowDialog = Windows.Forms.DialogResult.OK Then
            If a.FileName.ToLower.EndsWith(".png") Then
                PictureBox_obj.Image.Save(a.FileName, Imaging.ImageFormat.Png)
            Else
                PictureBox_obj.Image.Save(a.FileName, Imaging.ImageFormat.Jpeg)
            End If
            GotoFileAndSelectFile(a.FileName)
        End If
    End Sub

    Private Sub 颜色ToolStripMenuItem_Click(ByVal sender As Object, e As EventArgs) Handles 颜色ToolStripMenuItem.Click
        ' Bar or area fill colour; other modes ignore this item, which the tree-map and viewer
        ' setups hide.
        Dim cd As ColorDialog = New ColorDialog
        Select Case DrawType
            Case 0 : cd.Color = BarColor.Color : If cd.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
                BarColor.Color = cd.Color : DrawBar()
            Case 1 : cd.Color = BarColor.Color : If cd.ShowDialog = Windows.Forms.DialogResult.OK Then BarColor.Color = cd.Color : DrawArea()
        End Select
    End Sub

    Private Sub 背景ToolStripMenuItem_Click(ByVal sender As Object, e As EventArgs) Handles 背景ToolStripMenuItem.Click
        ' Background colour for every mode, applied through DrawALL.
        Dim cd As ColorDialog = New ColorDialog
        cd.Color = ColorBack
        If cd.ShowDialog = Windows.Forms.DialogResult.OK Then ColorBack = cd.Color : DrawALL()
    End Sub

    Private Sub Form_PlotBar_ResizeEnd(ByVal sender As Object, e As EventArgs) Handles Me.ResizeEnd
        ' Recomputes layout after a resize for the current mode, once IsRun is set and the form is
        ' larger than 100×100. Bar and area mode measure margins from the fonts as BarInit does,
        ' and the tree map needs none. The 3D view keeps its 20-pixel margins, zoom and stored
        ' point pixels, and only recomputes the plot size before redrawing.
        If IsRun = True AndAlso Me.Width > 100 AndAlso Me.Height > 100 Then
            Select Case DrawType
                Case 0
                    Dim g As Graphics = PictureBox_obj.CreateGraphics
                    ' Draw_y, the x-axis row, is the picture height minus 5, the x-axis name
                    ' height, 3, the tick label height and 6. Draw_Height leaves 10 + title height
                    ' + 20 above it. Draw_x fits the wider of the MinY and MaxY texts plus 16 and
                    ' the rotated y-name height, and 40 pixels stay free on the right.
                    Draw_y = PictureBox_obj.Height - 5 - g.MeasureString("x", AxisFont).Height - 3.0F - g.MeasureString("1", ValueFont).Height - 6.0F
                    Draw_Height = Draw_y - 10 - g.MeasureString("x", AxisFont).Height - 20.0!
                    Draw_x = g.MeasureString(MinY.ToString, ValueFont).Width
                    If Draw_x < g.MeasureString(MaxY.ToString, ValueFont).Width Then Draw_x = g.MeasureString(MaxY.ToString, ValueFont).Width
                    Draw_x += 16.0F + g.MeasureString("y", AxisFont).Height
                    Draw_Width = PictureBox_obj.Width - Draw_x - 40
                    g.Dispose()
                    ' Plots smaller than 10 pixels in either direction are not drawn.
                    If Draw_Width > 10 And Draw_Height > 10 Then DrawBar()
                Case 1
                    Dim g As Graphics = PictureBox_obj.CreateGraphics
                    Draw_y = PictureBox_obj.Height - 5 - g.MeasureString("x", AxisFont).Height - 3.0F - g.MeasureString("1", ValueFont).Height - 6.0F
                    Draw_Height = Draw_y - 10 - g.MeasureString("x", AxisFont).Height - 20.0!
                    Draw_x = g.MeasureString(MinY.ToString, ValueFont).Width
                    If Draw_x < g.MeasureString(MaxY.ToString, ValueFont).Width Then Draw_x = g.MeasureString(MaxY.ToString, ValueFont).Width
                    Draw_x += 16.0F + g.MeasureString("y", AxisFont).Height
                    Draw_Width = PictureBox_obj.Width - Draw_x - 40
                    g.Dispose()
                    If Draw_Width > 10 And Draw_Height > 10 Then DrawArea()
                Case 2
                    DrawMatrixArea()
                Case 4
                    Draw_Height = PictureBox_obj.Height - 2 * Draw_y : Draw_Width = PictureBox_obj.Width - 2 * Draw_x
                    SLAM_Draw()
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Chooses tick spacing for a range. The span is scaled by powers of ten into 1 to 10 and
    ''' rounded to an Integer x; a span that rounds to 1 is rescaled once more, so x lands from 10
    ''' to 15. x then picks StepV as a multiple of k = 10^p, and StartV becomes the lowest multiple
    ''' of k at or above Min. Example: Max 125, Min 0 gives 1.25, rescaled to 12.5, x = 12 by
    ''' banker's rounding, k = 10 and step 30. The start is 0, so the ticks are 0, 30, 60, 90, 120.
    ''' Max is expected to exceed Min, which BarInit arranges.
    ''' </summary>
    Public Sub GetStep(ByVal Max As Double, ByVal Min As Double, ByRef StartV As Double, ByRef StepV As Double)
        Dim n As Double = Max - Min
        Dim p As Integer = 0
        Do While n > 10.0
            n /= 10 : p += 1
        Loop
        Do While n < 1.0
            n *= 10 : p -= 1
        Loop
        '如果只有一个点的话
        Dim x As Integer = n
        If x = 1 Then n *= 10 : p -= 1 : x = n
        Dim k As Double = 10 ^ p
        Select Case x
            Case 2 : StepV = k / 2
            Case 3 : StepV = k / 2
            Case 4 : StepV = k
            Case 5 : StepV = k
            Case 6 : StepV = 1.5 * k
            Case 7 : StepV = 1.5 * k
            Case 8 : StepV = 2.0 * k
            Case 9 : StepV = 2.0 * k
            Case 10 : StepV = 2.5 * k
            Case 11 : StepV = 2.5 * k
            Case 12 : StepV = 3.0 * k
            Case 13 : StepV = 3.0 * k
            Case 14 : StepV = 3.5 * k
            Case 15 : StepV = 3.5 * k
            Case 16 : StepV = 4.0 * k
            Case 17 : StepV = 4.0 * k
        End Select
        n = k * x
        ' When k·x is below Min, StartV steps up by k until it reaches Min; otherwise n steps down
        ' until it reaches or passes Min.
        If n < Min Then
            StartV = n + k
            Do While StartV < Min : StartV += k : Loop
            Exit Sub
        End If
        Do While n > Min
            n -= k
            If n < Min Then StartV = n + k : Exit Do
            If n = Min Then StartV = n : Exit Do
        Loop
    End Sub
    Private Sub Form_PlotBar_Load(ByVal sender As Object, e As EventArgs) Handles MyBase.Load
        ' Load configures the form from DrawType: a dotted grey grid for the bar chart, or for the
        ' viewer the hidden chart-only items and the SLAM setup sequence. In that sequence
        ' SLAM_Getw and the menu need the names SlamLoad assigns, and SLAM_Draw needs SLAM_h from
        ' SLAM_Getw and the new background. Other modes draw through DrawALL, and IsRun is set at
        ' the end, enabling resize redraws.
        ToolStripMenuItem9.Visible = (DrawType = 0)
        If DrawType = 0 Then gridColorPen.DashStyle = Drawing2D.DashStyle.Custom : gridColorPen.DashPattern = New Single() {1.0F, 2.0F} : gridColorPen.Color = Color.Gray
        If DrawType = 4 Then
            Me.Text = "SLAM查看"
            颜色ToolStripMenuItem.Visible = False
            ToolStripMenuItem5.Visible = False
            ToolStripMenuItem4.Visible = False
            ToolStripMenuItem3.Visible = False
            ToolStripMenuItem8.Visible = False
            ToolStripMenuItem7.Visible = False
            ToolStripMenuItem6.Visible = False
            ToolStripMenuItem1.Visible = False
            ToolStripMenuItem2.Visible = False
            SlamLoad()
            SLAM_Getw()
            ColorBack = Color.FromArgb(215, 216, 211)
            SLAM_Draw()
            SLAMMentrip()
        Else
            ToolStripMenuItem7.Visible = (DrawType = 0)
            ToolStripMenuItem8.Visible = (2 = DrawType)
            DrawALL()
        End If
        IsRun = True
        Me.TopMost = My.Forms.FormNumber.TopMost
    End Sub
    Public Sub BarInit()
        ' Prepares bar and area data after the caller fills BarUp_Y and optionally BarDown_Y,
        ' BarX, BarY_X_Witdh and XLabel. It computes padded axis ranges, the tick start and step,
        ' default positions and widths and the layout margins. It also orders each up/down pair,
        ' fills missing x labels and rebuilds YLabel as tick texts. It needs a non-empty BarUp_Y
        ' and a created picture box, because it measures text through it.
        Dim i As Integer, x As Double
        Dim BarMaxDown As Double
        Dim BarMinDown As Double
        Dim BarY_X_Witdh_Stard As Double
        If BarDown_Y.Length <> BarUp_Y.Length Then
            ReDim BarDown_Y(BarUp_Y.Length - 1)
            BarMaxDown = 0
            BarMinDown = 0
        Else
            GetMaxMin(BarDown_Y, BarMaxDown, BarMinDown)
        End If
        GetMaxMin(BarUp_Y, MaxY, MinY)
        If MaxY < BarMaxDown Then MaxY = BarMaxDown
        If MinY > BarMinDown Then MinY = BarMinDown
        ' Range padding: equal limits become 0 to 1 when zero, otherwise MaxY grows by half its
        ' magnitude (5 and 5 give 5 to 7.5). A non-negative range gets MaxY × 1.25 and MinY × 0.75
        ' (10..100 becomes 7.5..125). A non-positive range lowers MinY by a quarter and raises
        ' MaxY by half its magnitude, capped at 0 (−100..−10 becomes −125..−5). A range crossing
        ' zero grows by a quarter of its span on each side (−50..50 becomes −75..75).
        If MaxY = MinY Then
            If MaxY = 0.0 Then MaxY = 1.0 Else MaxY += Math.Abs(MaxY) * 0.5
        ElseIf MinY >= 0.0 Then '最小值大于等于0
            MaxY *= 1.25 : MinY -= MinY * 0.25 : If MinY < 0.0 Then MinY = 0.0
        ElseIf MaxY <= 0.0 Then
            MinY -= Math.Abs(MinY) * 0.25 : MaxY += Math.Abs(MaxY) * 0.5
            If MaxY > 0.0 Then MaxY = 0.0
        Else
            BarMinDown = (MaxY - MinY) * 0.25 : MaxY += BarMinDown : MinY -= BarMinDown
        End If
        GetStep(MaxY, MinY, StartY, StepY)
        '
        ' 绘制X轴相对坐标,最小值最大值
        '
        If BarX.Length <> BarUp_Y.Length Then
            ' Without matching positions the bars go to 1..N with range 0..N; widths default to
            ' 0.8 only when they were also mismatched.
            Dim Is_BarY_X_Witdh_Init As Boolean = False
            If BarY_X_Witdh.Length <> BarUp_Y.Length Then ReDim BarY_X_Witdh(BarUp_Y.Length - 1) : Is_BarY_X_Witdh_Init = True
            ReDim BarX(BarUp_Y.Length - 1)
            For i = 1 To BarUp_Y.Length
                BarX(i - 1) = i : If Is_BarY_X_Witdh_Init = True Then BarY_X_Witdh(i - 1) = 0.8
            Next
            MaxX = BarUp_Y.Length : MinX = 0.0
        Else
            ' With supplied positions, the x range is padded by the same rules as y.
            GetMaxMin(BarX, MaxX, MinX)
            If MinX = MaxX Then
                If MaxX = 0.0 Then MaxX = 1.0 Else MaxX += Math.Abs(MaxX) * 0.5
            ElseIf MinX >= 0.0 Then '最小值大于等于0
                MaxX *= 1.25 : MinX -= MinX * 0.25 : If MinX < 0.0 Then MinX = 0.0
            ElseIf MaxX <= 0.0 Then
                MinX -= Math.Abs(MinX) * 0.25 : MaxX += Math.Abs(MaxX) * 0.5
                If MaxX > 0.0 Then MaxX = 0.0
            Else
                BarMinDown = (MaxX - MinX) * 0.25 : MaxX += BarMinDown : MinX -= BarMinDown
            End If
            '
            If BarY_X_Witdh.Length <> BarUp_Y.Length Then
                ' The default width is 0.8 times the largest gap between neighbouring positions,
                ' or 0.8 when all gaps are zero or there is a single bar.
                ReDim BarY_X_Witdh(BarUp_Y.Length - 1)
                BarY_X_Witdh_Stard = 0
                For i = 1 To BarUp_Y.Length - 1
                    If BarY_X_Witdh_Stard < Math.Abs(BarX(i) - BarX(i - 1)) Then BarY_X_Witdh_Stard = Math.Abs(BarX(i) - BarX(i - 1))
                Next
                If BarY_X_Witdh_Stard = 0.0 Then BarY_X_Witdh_Stard = 1.0
                BarY_X_Witdh_Stard *= 0.8
                For i = 0 To BarY_X_Witdh.Length - 1 : BarY_X_Witdh(i) = BarY_X_Witdh_Stard : Next
            End If
        End If
        '
        x = BarX(BarX.Length - 1) + BarY_X_Witdh(BarX.Length - 1)
        ' The range is widened so the last and first bars fit. For three default bars, MaxX grows
        ' from 3 to 3.8, and MinX 0 already lies below 1 − 0.8.
        If MaxX < x Then MaxX = x
        x = BarX(0) - BarY_X_Witdh(0)
        If MinX > x Then MinX = x
        Dim g As Graphics = PictureBox_obj.CreateGraphics
        ' Same margin measurement as the resize handler; it uses the MinY and MaxY text widths, so
        ' it must come after the padding above.
        Draw_y = PictureBox_obj.Height - 5 - g.MeasureString("x", AxisFont).Height - 3.0F - g.MeasureString("1", ValueFont).Height - 6.0F
        Draw_Height = Draw_y - 10 - g.MeasureString("x", AxisFont).Height - 20.0!
        Draw_x = g.MeasureString(MinY.ToString, ValueFont).Width
        If Draw_x < g.MeasureString(MaxY.ToString, ValueFont).Width Then Draw_x = g.MeasureString(MaxY.ToString, ValueFont).Width
        Draw_x += 16.0F + g.MeasureString("y", AxisFont).Height
        Draw_Width = PictureBox_obj.Width - Draw_x - 40
        g.Dispose()
        GetStep(MaxY, MinY, StartY, StepY)
        ' Each pair is swapped when up is below down, so bar heights in DrawBar are non-negative.
        For i = 0 To BarUp_Y.Length - 1
            If BarUp_Y(i) < BarDown_Y(i) Then BarMaxDown = BarUp_Y(i) : BarUp_Y(i) = BarDown_Y(i) : BarDown_Y(i) = BarMaxDown
        Next

        '
        If XLabel.Length <> BarX.Length Then
            ReDim XLabel(BarX.Length - 1)
        End If
        ' Missing x labels default to the position's text.
        For i = 0 To BarX.Length - 1
            If XLabel(i) = "" Then XLabel(i) = BarX(i).ToString
        Next
        ' Counts ticks from StartY in StepY steps up to MaxY, then stores their texts. DrawBar and
        ' DrawArea walk the same sequence and index YLabel by tick number, so both must see the
        ' same StartY, StepY and MaxY.
        i = 0
        Dim y As Double = StartY
        Do While y <= MaxY : i += 1 : y += StepY : Loop
        ReDim YLabel(i - 1)
        y = StartY : i = 0
        Do While y <= MaxY : YLabel(i) = y.ToString : i += 1 : y += StepY : Loop
        IsRun = True
    End Sub

    ''' <summary>
    ''' Finds the maximum and minimum in one pass. ElseIf is enough, because a value cannot both
    ''' exceed the maximum and fall below the minimum. The array needs at least one element.
    ''' </summary>
    Public Sub GetMaxMin(ByRef y() As Double, ByRef Max As Double, ByRef Min As Double)
        Dim i As Integer
        Max = y(0) : Min = Max
        For i = 1 To y.Length - 1
            If y(i) > Max Then
                Max = y(i)
            ElseIf y(i) < Min Then
                Min = y(i)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Renders the bar chart from the state prepared by BarInit. It draws the frame, the y ticks
    ''' with labels and optional grid lines, the reference line, and one filled bar per value with
    ''' its x tick and label. Then come the title, the x-axis name and the rotated y-axis name.
    ''' Pixel y is Draw_y − (value − MinY)·dy, so larger values are drawn higher.
    ''' </summary>
    Public Sub DrawBar()
        Dim bitmap1 As Bitmap = New Bitmap(PictureBox_obj.Width, PictureBox_obj.Height)
        Dim g1 As Graphics = Graphics.FromImage(bitmap1)
        g1.Clear(ColorBack)
        SetHQForGraph(g1)
        Dim count As Integer, dy As Double = Draw_Height / (MaxY - MinY)
        Dim Value As Integer, len As Integer, start_x, start_y As Integer
        Dim EndX As Integer
        Dim dx As Double
        start_x = Draw_x
        EndX = start_x + Draw_Width
        g1.DrawLine(Pens.Black, Draw_x, Draw_y, Draw_x, Draw_y - Draw_Height)
        g1.DrawLine(Pens.Black, Draw_x, Draw_y, Draw_x + Draw_Width, Draw_y)
        If IsAll = True Then
            g1.DrawLine(Pens.Black, Draw_x + Draw_Width, Draw_y, EndX, Draw_y - Draw_Height)
            g1.DrawLine(Pens.Black, Draw_x, Draw_y - Draw_Height, EndX, Draw_y - Draw_Height)
        End If
        Value = start_x - 6
        Dim st As StringFormat = New StringFormat
        Dim V As Double, st_Hight2 As Integer
        V = StartY : st.Alignment = StringAlignment.Far
        count = 0
        st_Hight2 = g1.MeasureString("1", ValueFont).Height \ 2
        ' Walks the same tick sequence BarInit used to build YLabel.
        Do While V <= MaxY
            start_y = Draw_y - (V - MinY) * dy
            g1.DrawLine(Pens.Black, Draw_x, start_y, Value, start_y)
            g1.DrawString(YLabel(count), ValueFont, Brushes.Black, Value - 2, start_y - st_Hight2, st)
            If isDrawGrid_ Then
                g1.DrawLine(gridColorPen, Draw_x, start_y, EndX, start_y)
            End If
            V += StepY : count += 1
        Loop
        If LinePosition <= MaxY And LinePosition >= MinY Then
            start_y = Draw_y - (LinePosition - MinY) * dy
            g1.DrawLine(LineColor, Draw_x, start_y, EndX, start_y)
        End If
        dx = Draw_Width / (MaxX - MinX)
        st.Alignment = StringAlignment.Center
        For count = 0 To BarUp_Y.Length - 1
            ' Each bar is centred on its BarX value: the left edge is half a width before it, and
            ' the tick and label sit at the centre. Example: Draw_x 50, MinX 0, dx 100, BarX 1 and
            ' width 0.8 give a left edge at 110, a width of 80 pixels and a centre at 150.
            start_x = Draw_x + (BarX(count) - BarY_X_Witdh(count) / 2.0 - MinX) * dx
            start_y = Draw_y - (BarUp_Y(count) - MinY) * dy
            len = (BarUp_Y(count) - BarDown_Y(count)) * dy
            Value = BarY_X_Witdh(count) * dx
            g1.FillRectangle(BarColor, start_x, start_y, Value, len)
            start_x += Value \ 2
            g1.DrawLine(Pens.Black, start_x, Draw_y, start_x, Draw_y + 6)
            g1.DrawString(XLabel(count).ToString, ValueFont, Brushes.Black, start_x, Draw_y + 6 + 2, st)
        Next
        If Title <> "" Then g1.DrawString(Title, AxisFont, Brushes.Black, Draw_x + Draw_Width \ 2, 10 + 10, st)
        If XAxisName <> "" Then g1.DrawString(XAxisName, AxisFont, Brushes.Black, Draw_x + Draw_Width \ 2, Draw_y + 8 + 2 + g1.MeasureString("1", ValueFont).Height, st)
        st.Alignment = StringAlignment.Center : st.LineAlignment = StringAlignment.Near
        ' The y-axis name goes left of the tick labels, measured from the label that compares
        ' greatest as a string. The transform rotates the drawing by 270 degrees about (Value,
        ' start_y), so the text reads bottom to top, centred on the axis.
        If YAxisName <> "" Then
            Value = 0
            For count = 1 To YLabel.Length - 1
                If YLabel(count) > YLabel(Value) Then Value = count
            Next
            Value = Draw_x - (g1.MeasureString(YLabel(Value), ValueFont).Width + 2.0F + 6.0F + 2.0F) - g1.MeasureString("m", AxisFont).Height - 6.0F
            If Value <= 1 Then Value = 1
            start_y = Draw_y - Draw_Height \ 2 - g1.MeasureString(YAxisName, AxisFont).Width \ 2
            g1.TranslateTransform(0 - Value, 0 - start_y, Drawing2D.MatrixOrder.Append)
            g1.RotateTransform(270, Drawing2D.MatrixOrder.Append)
            g1.TranslateTransform(Value, start_y, Drawing2D.MatrixOrder.Append)
            g1.DrawString(YAxisName, AxisFont, Brushes.Black, Value, start_y, st)
        End If
        g1.Save()
        g1.Dispose()
        ' The old image is disposed before the new bitmap takes its place.
        If PictureBox_obj.Image IsNot Nothing Then PictureBox_obj.Image.Dispose()
        PictureBox_obj.Image = bitmap1
        Me.PictureBox_obj.Refresh()
    End Sub
    ''' <summary>
    ''' Renders the area chart: a filled band between the upper and lower values of neighbouring
    ''' points, bars at each point as in DrawBar, then the title, axis names, y ticks and reference
    ''' line. It draws no grid lines.
    ''' </summary>
    Public Sub DrawArea()
        Dim bitmap1 As Bitmap = New Bitmap(PictureBox_obj.Width, PictureBox_obj.Height)
        Dim g1 As Graphics = Graphics.FromImage(bitmap1)
        Dim p As Integer, bc As Integer
        Dim count As Integer, dy As Integer
        Dim Value As Integer, len As Integer, start_x As Integer, start_y As Integer
        Dim dx, Draw_y_Height, start_y_Height As Integer
        SetHQForGraph(g1)
        Dim ar(3) As Point
        g1.Clear(ColorBack)
        Dim Float1, Float2 As Double
        Float1 = Draw_Width / (MaxX - MinX) : Float2 = Draw_Height / (MaxY - MinY)
        '
        g1.DrawLine(Pens.Black, Draw_x, Draw_y, Draw_x, Draw_y - Draw_Height)
        g1.DrawLine(Pens.Black, Draw_x, Draw_y, Draw_x + Draw_Width, Draw_y)
        If IsAll = True Then
            g1.DrawLine(Pens.Black, Draw_x + Draw_Width, Draw_y, Draw_x + Draw_Width, Draw_y - Draw_Height)
            g1.DrawLine(Pens.Black, Draw_x, Draw_y - Draw_Height, Draw_x + Draw_Width, Draw_y - Draw_Height)
        End If
        Dim st As StringFormat = New StringFormat
        st.Alignment = StringAlignment.Center
        bc = BarUp_Y.Length - 1
        p = Draw_x + (BarX(0) - MinX) * Float1
        start_y = Draw_y - (BarUp_Y(0) - MinY) * Float2
        dy = Draw_y - (BarDown_Y(0) - MinY) * Float2
        ' Each quadrilateral joins the previous point's upper and lower pixels with the current
        ' point's lower and upper pixels, in that order so the outline does not cross itself; dy
        ' is reused as the previous lower pixel row.
        For count = 1 To bc
            dx = Draw_x + (BarX(count) - MinX) * Float1
            Draw_y_Height = Draw_y - (BarUp_Y(count) - MinY) * Float2
            start_y_Height = Draw_y - (BarDown_Y(count) - MinY) * Float2
            ar(0).X = p : ar(1).X = p : ar(0).Y = start_y : ar(1).Y = dy
            ar(2).X = dx : ar(3).X = dx : ar(2).Y = start_y_Height : ar(3).Y = Draw_y_Height
            g1.FillPolygon(BarColor, ar)
            p = dx : start_y = Draw_y_Height : dy = start_y_Height
        Next
        For count = 0 To bc
            Value = Draw_x + (BarX(count) - BarY_X_Witdh(count) / 2.0 - MinX) * Float1
            start_y = Draw_y - (BarUp_Y(count) - MinY) * Float2
            len = (BarUp_Y(count) - BarDown_Y(count)) * Float2
            start_x = BarY_X_Witdh(count) * Float1
            g1.FillRectangle(BarColor, Value, start_y, start_x, len)
            Value += start_x \ 2
            g1.DrawLine(Pens.Black, Value, Draw_y, Value, Draw_y + 6)
            g1.DrawString(XLabel(count).ToString, ValueFont, Brushes.Black, Value, Draw_y + 6 + 2, st)
        Next
        If Title <> "" Then g1.DrawString(Title, AxisFont, Brushes.Black, Draw_x + Draw_Width \ 2, 10 + 10, st)
        If XAxisName <> "" Then g1.DrawString(XAxisName, AxisFont, Brushes.Black, Draw_x + Draw_Width \ 2, Draw_y + 8 + 2 + g1.MeasureString("1", ValueFont).Height, st)
        Dim V As Double, st_Hight2 As Integer
        V = StartY : Value = Draw_x - 6 : st.Alignment = StringAlignment.Far
        count = 0 : start_x = Draw_x
        st_Hight2 = g1.MeasureString("1", ValueFont).Height \ 2
        ' Same tick walk as DrawBar, indexing YLabel by tick number.
        Do While V <= MaxY
            start_y = Draw_y - (V - MinY) * Float2 '绘制y轴
            g1.DrawLine(Pens.Black, start_x, start_y, Value, start_y)
            g1.DrawString(YLabel(count), ValueFont, Brushes.Black, Value - 2, start_y - st_Hight2, st)
            V += StepY
            count += 1
        Loop
        If LinePosition <= MaxY And LinePosition >= MinY Then
            start_y = Draw_y - (LinePosition - MinY) * Float2
            g1.DrawLine(LineColor, Draw_x, start_y, Draw_x + Draw_Width, start_y)
        End If
        st.Alignment = StringAlignment.Center : st.LineAlignment = StringAlignment.Near
        ' Same rotated y-axis name as DrawBar, placed 6 pixels further right because no extra gap
        ' is subtracted.
        If YAxisName <> "" Then
            Value = 0
            For count = 1 To YLabel.Length - 1
                If YLabel(count) > YLabel(Value) Then Value = count
            Next
            Value = Draw_x - (g1.MeasureString(YLabel(Value), ValueFont).Width + 2.0F + 6.0F + 2.0F) - g1.MeasureString("m", AxisFont).Height
            If Value <= 1 Then Value = 1
            start_y = Draw_y - Draw_Height \ 2 - g1.MeasureString(YAxisName, AxisFont).Width \ 2
            g1.TranslateTransform(0 - Value, 0 - start_y, Drawing2D.MatrixOrder.Append)
            g1.RotateTransform(270, Drawing2D.MatrixOrder.Append)
            g1.TranslateTransform(Value, start_y, Drawing2D.MatrixOrder.Append)
            g1.DrawString(YAxisName, AxisFont, Brushes.Black, Value, start_y, st)
        End If
        g1.Save()
        g1.Dispose()
        If PictureBox_obj.Image IsNot Nothing Then PictureBox_obj.Image.Dispose()
        PictureBox_obj.Image = bitmap1
        Me.PictureBox_obj.Refresh()
    End Sub
#End Region
End Class
