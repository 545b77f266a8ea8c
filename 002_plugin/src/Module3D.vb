' Projects 3D shapes onto a 2D bitmap. The shapes are polygons, axis-aligned boxes, point clouds
' and upright cylinders. Each shape class holds its world points and knows how to draw them.
' Draw3D collects the shapes and computes a view matrix from two angles in degrees, vFrontZ_ and
' vTopZ_. It writes each point's projected px/py, scales those to pixel positions p, and asks each
' shape to draw itself. Callers add objects, then call Init to colour point clouds by value and
' UpdateData to project and measure the plot range, before DrawBit renders the image and an
' optional colour bar.
Imports System.Drawing.Drawing2D

Module Module3D
    ''' <summary>
    ''' Draw3D reads each object's vType at run time to decide which class to cast it to, so every
    ''' shape class carries one of these values.
    ''' </summary>
    Public Enum DrawType_E As Byte
        Cyclinder_E
        Polygon_E
        Cube_E
        Points_E
    End Enum
    ''' <summary>
    ''' One vertex that flows through three coordinate stages: world (x, y, z), projected plane (px,
    ''' py) set by Draw3D.UpdateData, and pixel p set by Draw3D.DrawBit just before drawing.
    ''' </summary>
    Public Class Point3D
        Public id As Integer
        Public x As Double
        Public y As Double
        Public z As Double
        ''' <summary>
        ''' Optional per-point data taken from the fourth column of a point cloud's input; Init maps
        ''' it onto the colour scale.
        ''' </summary>
        Public colorValue As Double
        Public sizeValue As Double

        ''' <summary>
        ''' Projected coordinates written by UpdateData; DrawBit turns them into pixels after taking
        ''' the minimum over all objects as the origin.
        ''' </summary>
        Public px As Double
        Public py As Double

        ''' <summary>
        ''' Integer pixel position, so the Double results assigned in DrawBit are rounded here.
        ''' </summary>
        Public p As Point
        ''' <summary>
        ''' Each point owns its own brush, so SetPointColor and Init change colours per point by
        ''' mutating this brush rather than replacing it.
        ''' </summary>
        Public color As SolidBrush
        ''' <summary>
        ''' Circle diameter in pixels used by DrawPoints.Draw; the cloud constructor starts it at 8.
        ''' </summary>
        Public size As Integer
    End Class

    ''' <summary>
    ''' Closed outline through an ordered list of 3D vertices, drawn as one GDI+ polygon.
    ''' </summary>
    Public Class DrawPolygon
        Public vType As DrawType_E = DrawType_E.Polygon_E
        ''' <summary>
        ''' Set to True only after the input passes the size checks in the constructor; on rejection
        ''' vecPoints stays a one-slot array holding Nothing.
        ''' </summary>
        Public vIsOK As Boolean = False


        Public vPen As New Pen(Brushes.Black, 2)
        Public vIsShow As Boolean = True

        ''' <summary>
        ''' Each shape's vMin/vMax fields are the world-space bounds of its input rows, taken from
        ''' the columns used for x, y and z.
        ''' </summary>
        Public vecPoints As Point3D() = New Point3D(0) {}

        Public vMaxX As Double
        Public vMinX As Double

        Public vMaxY As Double
        Public vMinY As Double

        Public vMaxZ As Double
        Public vMinZ As Double


        ''' <summary>
        ''' xyz is read as rows of (x, y, z); extra columns are ignored.
        ''' </summary>
        Public Sub New(ByRef xyz As Double(,))
            Dim n As Integer
            n = xyz.GetLength(0)
            ' Rejects fewer than three rows or fewer than three columns, because n * 3 > Length
            ' means the row width is under 3; Or evaluates both sides, which is harmless here.
            If n < 3 Or n * 3 > xyz.Length Then Exit Sub
            n = n - 1 '! last index
            vIsOK = True

            ' ReDim to the last index n gives exactly one Point3D per input row.
            ReDim vecPoints(n)
            Dim i As Integer
            For i = 0 To n
                Dim p As New Point3D
                p.x = xyz(i, 0)
                p.y = xyz(i, 1)
                p.z = xyz(i, 2)
                vecPoints(i) = p
            Next
            ' The bounds are seeded from row 0 and then widened. ElseIf is enough because a value
            ' above the running max cannot also be below the running min.
            vMaxX = xyz(0, 0)
            vMinX = vMaxX
            vMaxY = xyz(0, 1)
            vMinY = vMaxY
            vMaxZ = xyz(0, 2)
            vMinZ = vMaxZ
            For i = 1 To n
                If xyz(i, 0) > vMaxX Then
                    vMaxX = xyz(i, 0)
                ElseIf xyz(i, 0) < vMinX Then
                    vMinX = xyz(i, 0)
                End If
                If xyz(i, 1) > vMaxY Then
                    vMaxY = xyz(i, 1)
                ElseIf xyz(i, 1) < vMinY Then
                    vMinY = xyz(i, 1)
                End If
                If xyz(i, 2) > vMaxZ Then
                    vMaxZ = xyz(i, 2)
                ElseIf xyz(i, 2) < vMinZ Then
                    vMinZ = xyz(i, 2)
                End If
            Next

        End Sub
        ''' <summary>
        ''' Expects DrawBit to have filled each vertex's p first; the Point values widen to PointF
        ''' for DrawPolygon, which joins the last vertex back to the first.
        ''' </summary>
        Sub Draw(ByRef g As System.Drawing.Graphics)
            If vIsShow = False Then Exit Sub

            Dim ps As PointF() = New PointF(0) {}
            Dim n As Integer = vecPoints.Count - 1
            ReDim ps(n)
            For i As Integer = 0 To n
                ps(i) = vecPoints(i).p
            Next


            g.DrawPolygon(vPen, ps)
            g.Save()

        End Sub

    End Class

    ''' <summary>
    ''' Box made of a bottom and a top face, each with four corners at one z, joined by four
    ''' vertical edges.
    ''' </summary>
    Public Class DrawCube
        Public vType As DrawType_E = DrawType_E.Cube_E
        Public vIsOK As Boolean = False

        ''' <summary>
        ''' Both faces store their corners in perimeter order, so consecutive indices and the pair 0
        ''' and 3 are the face edges Draw strokes.
        ''' </summary>
        Public vUpPoint As Point3D() = New Point3D(3) {}
        Public vDownPoint As Point3D() = New Point3D(3) {}

        Public vPen As New Pen(Brushes.Black, 2)
        Public vIsShow As Boolean = True

        Public vMaxX As Double
        Public vMinX As Double

        Public vMaxY As Double
        Public vMinY As Double

        Public vMaxZ As Double
        Public vMinZ As Double

        ''' <summary>
        ''' Needs at least eight rows of at least three columns; only the first eight rows are used.
        ''' Any failed check returns with vIsOK still False.
        ''' </summary>
        Public Sub New(ByRef xyz As Double(,))
            If xyz.GetLength(0) < 8 OrElse xyz.GetLength(0) * 3 > xyz.Length Then Exit Sub

            Dim lp As New List(Of Point3D)
            For i As Integer = 0 To 7
                Dim p As New Point3D
                p.x = xyz(i, 0)
                p.y = xyz(i, 1)
                p.z = xyz(i, 2)
                lp.Add(p)
            Next
            ' Orders the eight corners by z before the face checks that follow.
            lp.Sort(Function(x, y) x.z < y.z)
            For j As Integer = 0 To 2
                If Math.Abs(lp(j).z - lp(j + 1).z) > 1.0E-12 Then Exit Sub
            Next
            For j As Integer = 4 To 6
                If Math.Abs(lp(j).z - lp(j + 1).z) > 1.0E-12 Then Exit Sub
            Next
            ' Corners 0-3 must share one z within 1e-12, and so must corners 4-7, and the two
            ' groups must differ. Without that split, equal heights would give a flat box with the
            ' faces on top of each other.
            If Math.Abs(lp(3).z - lp(4).z) < 1.0E-12 Then Exit Sub

            Dim lp2 As New List(Of Point3D)
            For j As Integer = 0 To 3
                lp2.Add(lp(j))
            Next
            ' Sorts a face by x, then by y. For a rectangle with corners at x0<x1 and y0<y1 this
            ' gives (x0,y0),(x0,y1),(x1,y0),(x1,y1). Taking indices 0,1,3,2 then walks the
            ' perimeter: (x0,y0),(x0,y1),(x1,y1),(x1,y0).
            lp2.Sort(Function(x, y) If(x.x = y.x, x.y.CompareTo(y.y), x.x.CompareTo(y.x)))
            vDownPoint(0) = lp2(0)
            vDownPoint(1) = lp2(1)
            vDownPoint(2) = lp2(3)
            vDownPoint(3) = lp2(2)

            ' The same ordering is applied to the higher face, built from corners 4-7.
            lp2.Clear()
            For j As Integer = 0 To 3
                lp2.Add(lp(j + 4))
            Next
            lp2.Sort(Function(x, y) If(x.x = y.x, x.y.CompareTo(y.y), x.x.CompareTo(y.x)))

            vUpPoint(0) = lp2(0)
            vUpPoint(1) = lp2(1)
            vUpPoint(2) = lp2(3)
            vUpPoint(3) = lp2(2)


            ' The bounds come from the first eight input rows in their original order.
            vMaxX = xyz(0, 0)
            vMinX = vMaxX
            vMaxY = xyz(0, 1)
            vMinY = vMaxY
            vMaxZ = xyz(0, 2)
            vMinZ = vMaxZ
            For i As Integer = 1 To 7
                If xyz(i, 0) > vMaxX Then
                    vMaxX = xyz(i, 0)
                ElseIf xyz(i, 0) < vMinX Then
                    vMinX = xyz(i, 0)
                End If
                If xyz(i, 1) > vMaxY Then
                    vMaxY = xyz(i, 1)
                ElseIf xyz(i, 1) < vMinY Then
                    vMinY = xyz(i, 1)
                End If
                If xyz(i, 2) > vMaxZ Then
                    vMaxZ = xyz(i, 2)
                ElseIf xyz(i, 2) < vMinZ Then
                    vMinZ = xyz(i, 2)
                End If
            Next

            ' Set last, so a box that fails any earlier check is marked as not usable.
            vIsOK = True
        End Sub

        ''' <summary>
        ''' Draws 12 edges: four verticals joining matching corners, then three consecutive edges
        ''' per face plus the closing 0-3 edge of each face.
        ''' </summary>
        Sub Draw(ByRef g As System.Drawing.Graphics)
            If vIsShow = False Then Exit Sub
            For i As Integer = 0 To 3
                g.DrawLine(vPen, vUpPoint(i).p, vDownPoint(i).p)
            Next
            For i As Integer = 0 To 2
                g.DrawLine(vPen, vUpPoint(i).p, vUpPoint(i + 1).p)
                g.DrawLine(vPen, vDownPoint(i).p, vDownPoint(i + 1).p)
            Next
            g.DrawLine(vPen, vUpPoint(0).p, vUpPoint(3).p)
            g.DrawLine(vPen, vDownPoint(0).p, vDownPoint(3).p)

            g.Save()
        End Sub

    End Class
    ''' <summary>
    ''' Scatter of 3D points drawn as filled circles, optionally joined in input order by a
    ''' polyline. It can also carry a colour value and a size value per point.
    ''' </summary>
    Public Class DrawPoints
        Public vecPoints As Point3D() = New Point3D(0) {}
        Public vIsShow As Boolean = True
        Public vPen As New Pen(Brushes.Black, 2)


        ''' <summary>
        ''' vShowPoint and vShowLine are independent, so Draw can show markers, a line, both or
        ''' neither.
        ''' </summary>
        Public vShowPoint As Boolean = True
        Public vShowLine As Boolean = False

        Public vType As DrawType_E = DrawType_E.Points_E
        Public vIsOK As Boolean = False

        Public vMaxX As Double
        Public vMinX As Double

        Public vMaxY As Double
        Public vMinY As Double

        Public vMaxZ As Double
        Public vMinZ As Double

        ''' <summary>
        ''' Value ranges of the optional fourth (colour) and fifth (size) input columns; they stay
        ''' zero when those columns are absent.
        ''' </summary>
        Public vMaxColor As Double
        Public vMinColor As Double

        Public vMaxSize As Double
        Public vMinSize As Double

        ''' <summary>
        ''' Rows are points; columns are x, y, z, then an optional colour value and an optional size
        ''' value.
        ''' </summary>
        Public Sub New(ByRef xyz As Double(,))

            Dim n As Integer
            n = xyz.GetLength(0)
            ' Column count derived from total length over rows. For a 10x5 array, c = 50 \ 10 = 5,
            ' so both optional columns are read. A zero-row array divides by zero here.
            Dim c As Integer = xyz.Length \ n
            If c < 3 Then Exit Sub
            vIsOK = True

            n = n - 1
            ReDim vecPoints(n)
            For i As Integer = 0 To n
                Dim p As New Point3D
                p.x = xyz(i, 0)
                p.y = xyz(i, 1)
                p.z = xyz(i, 2)
                ' Every point starts as an 8-pixel dark red dot with its own brush; Init later
                ' recolours points when colour values are present.
                p.size = 8
                p.color = New SolidBrush(Color.DarkRed)

                vecPoints(i) = p
            Next

            ' A fourth column fills colorValue and its range. With only three columns, colorValue
            ' stays 0 for every point.
            If c > 3 Then
                vMaxColor = xyz(0, 3)
                vMinColor = vMaxColor
                For i As Integer = 0 To n
                    vecPoints(i).colorValue = xyz(i, 3)
                    If xyz(i, 3) > vMaxColor Then
                        vMaxColor = xyz(i, 3)
                    ElseIf xyz(i, 3) < vMinColor Then
                        vMinColor = xyz(i, 3)
                    End If
                Next
            End If

            ' A fifth column fills sizeValue, which SetPointSizeByMul scales into pixel sizes.
            If c > 4 Then
                vMaxSize = xyz(0, 4)
                vMinSize = vMaxSize
                For i As Integer = 0 To n
                    vecPoints(i).sizeValue = xyz(i, 4)
                    If xyz(i, 4) > vMaxSize Then
                        vMaxSize = xyz(i, 4)
                    ElseIf xyz(i, 4) < vMinSize Then
                        vMinSize = xyz(i, 4)
                    End If
                Next
            End If

            vMaxX = xyz(0, 0)
            vMinX = vMaxX
            vMaxY = xyz(0, 1)
            vMinY = vMaxY
            vMaxZ = xyz(0, 2)
            vMinZ = vMaxZ
            For i As Integer = 1 To n
                If xyz(i, 0) > vMaxX Then
                    vMaxX = xyz(i, 0)
                ElseIf xyz(i, 0) < vMinX Then
                    vMinX = xyz(i, 0)
                End If
                If xyz(i, 1) > vMaxY Then
                    vMaxY = xyz(i, 1)
                ElseIf xyz(i, 1) < vMinY Then
                    vMinY = xyz(i, 1)
                End If
                If xyz(i, 2) > vMaxZ Then
                    vMaxZ = xyz(i, 2)
                ElseIf xyz(i, 2) < vMinZ Then
                    vMinZ = xyz(i, 2)
                End If
            Next

        End Sub
        ''' <summary>
        ''' Gives every point the same pixel diameter, replacing sizes set by SetPointSizeByMul.
        ''' </summary>
        Sub SetPointSize(ByVal n As Integer)
            For Each p In vecPoints
                p.size = n
            Next
        End Sub
        ''' <summary>
        ''' The product is rounded to the Integer size; for example, sizeValue 2.5 with mul 3 gives
        ''' 7.5, stored as 8.
        ''' </summary>
        Sub SetPointSizeByMul(ByVal mul As Double)
            For Each p In vecPoints
                p.size = p.sizeValue * mul
            Next
        End Sub
        ''' <summary>
        ''' Changes the colour of each point's own brush, so the next Init call overwrites it with
        ''' the value-based colour.
        ''' </summary>
        Sub SetPointColor(ByVal c As Color)
            For Each p In vecPoints
                p.color.Color = c
            Next
        End Sub

        ''' <summary>
        ''' Markers are drawn before the line, so the line sits on top of them.
        ''' </summary>
        Sub Draw(ByRef g As System.Drawing.Graphics)
            If vIsShow = False Then Exit Sub
            If vShowPoint Then
                Dim r As Integer
                For Each p In vecPoints
                    ' Integer half-diameter centres the circle on p; size 8 gives r = 4 and a box
                    ' from X-4 to X+4.
                    r = p.size \ 2
                    g.FillEllipse(p.color, p.p.X - r, p.p.Y - r, p.size, p.size)
                Next
            End If
            ' The polyline follows array order and is not closed, unlike DrawPolygon.
            If vShowLine Then
                Dim ps As PointF() = New PointF(0) {}
                Dim n As Integer = vecPoints.Count - 1
                ReDim ps(n)
                For i As Integer = 0 To n
                    ps(i) = vecPoints(i).p
                Next
                g.DrawLines(vPen, ps)
            End If
            g.Save()
        End Sub
    End Class

    ''' <summary>
    ''' Cylinder with its axis along z, built from two rings of 360 points, one at each end. It is
    ''' drawn as a shaded side band, two filled end ellipses, dotted diameters and an arrow along
    ''' the axis.
    ''' </summary>
    Public Class DrawCyclinder3D
        'DrawCyclinder3D
        Public vecUp As Point3D() = New Point3D(0) {}
        Public vecDown As Point3D() = New Point3D(0) {}
        Public vIsShow As Boolean = True
        Public vPen As New Pen(Brushes.Black, 1)
        Public vPenAxis As New Pen(Brushes.DarkGray, 1)

        Public vType As DrawType_E = DrawType_E.Cyclinder_E
        ''' <summary>
        ''' Unlike the other shapes, this starts as True because the constructor has no validation
        ''' step.
        ''' </summary>
        Public vIsOK As Boolean = True
        Public vDrawAxis As Boolean = True
        ''' <summary>
        ''' RectColor fills both the side band and the ring at higher z; FillColor fills the ring at
        ''' lower z.
        ''' </summary>
        Public RectColor As SolidBrush = New SolidBrush(Color.FromArgb(236, 236, 236))

        Public FillColor As SolidBrush = New SolidBrush(Color.FromArgb(234, 230, 231))

        ''' <summary>
        ''' Silhouette edge endpoints chosen by FindLine on every Draw, because they depend on the
        ''' current projection.
        ''' </summary>
        Dim vLeftP1_ As Point3D
        Dim vLeftP2_ As Point3D
        Dim vRightP1_ As Point3D
        Dim vRightP2_ As Point3D


        Public vMaxX As Double
        Public vMinX As Double

        Public vMaxY As Double
        Public vMinY As Double

        Public vMaxZ As Double
        Public vMinZ As Double


        ''' <summary>
        ''' cx, cy, cz is the centre, r the radius and h the full height; the rings sit at cz - h/2
        ''' and cz + h/2.
        ''' </summary>
        Public Sub New(ByVal cx As Double, ByVal cy As Double, ByVal cz As Double, ByVal r As Double, ByVal h As Double)
            vPenAxis.DashStyle = DashStyle.Dot

            ' One point per degree, so ring indices 0, 90, 180 and 270 sit at a quarter turn
            ' apart; Draw depends on this to pick its diameters.
            Dim segment As Integer = 360
            Dim ds_a As Double = 6.283185307179586 / segment
            ReDim vecUp(segment - 1)
            ReDim vecDown(segment - 1)

            Dim a As Double = 0
            ' vecUp gets the higher z (tz2) and vecDown the lower z (tz1), at the same x and y for
            ' each index.
            Dim tz1 As Double = cz - h / 2
            Dim tz2 As Double = cz + h / 2
            Dim p1 As Point3D
            Dim p2 As Point3D

            For i As Integer = 0 To segment - 1
                p1 = New Point3D
                p2 = New Point3D

                p1.x = cx + r * math_cos(a)
                p1.y = cy + r * math_sin(a)
                p1.z = tz2

                p2.x = p1.x
                p2.y = p1.y
                p2.z = tz1
                vecUp(i) = p1
                vecDown(i) = p2
                a = a + ds_a
            Next
            ' The bounds are set straight from the centre and radius rather than measured from the
            ' generated points.
            vMinZ = tz1
            vMaxZ = tz2
            vMinX = cx - r
            vMaxX = cx + r
            vMinY = cy - r
            vMaxY = cy + r
        End Sub

        ''' <summary>
        ''' Picks the top-ring points with the smallest and largest pixel X, plus the bottom points
        ''' at the same indices. These give the two vertical edges that outline the cylinder on
        ''' screen.
        ''' </summary>
        Private Sub FindLine()
            Dim i As Integer
            Dim iMin As Integer = 0
            Dim iMax As Integer = 0
            ' Starts both searches at index 0. With ElseIf, a point can only update one of the
            ' two. This is fine because a new minimum cannot also be a new maximum.
            For i = 1 To UBound(vecUp)
                If vecUp(i).p.X < vecUp(iMin).p.X Then
                    iMin = i
                ElseIf vecUp(i).p.X > vecUp(iMax).p.X Then
                    iMax = i
                End If
            Next
            vLeftP1_ = vecUp(iMin)
            vLeftP2_ = vecDown(iMin)
            vRightP1_ = vecUp(iMax)
            vRightP2_ = vecDown(iMax)
        End Sub
        ''' <summary>
        ''' Relies on DrawBit having set each ring point's p, since FindLine and every stroke read
        ''' pixel positions.
        ''' </summary>
        Sub Draw(ByRef g As System.Drawing.Graphics)
            If vIsShow = False Then Exit Sub
            Dim i As Integer
            FindLine()

            Dim pf As PointF()

            ' The quad runs left-top, left-bottom, right-bottom, right-top, so it covers the band
            ' between the two silhouette edges.
            pf = New PointF(3) {}
            pf(0) = vLeftP1_.p
            pf(1) = vLeftP2_.p
            pf(2) = vRightP2_.p
            pf(3) = vRightP1_.p
            g.FillPolygon(RectColor, pf)

            ' The same PointF array is reused for both rings; the two rings have the same length.
            Dim n As Integer = UBound(vecUp)
            ReDim pf(n)
            For i = 0 To n
                pf(i) = vecUp(i).p
            Next
            g.FillClosedCurve(RectColor, pf)
            g.DrawClosedCurve(vPen, pf)

            ' The ring at lower z is filled and outlined after the one at higher z, so it paints
            ' over it where they overlap on screen.
            For i = 0 To n
                pf(i) = vecDown(i).p
            Next
            g.FillClosedCurve(FillColor, pf)
            g.DrawClosedCurve(vPen, pf)

            ' Dotted diameters through index pairs 0-180 and 90-270 on each ring, then dotted
            ' verticals at those four angles.
            g.DrawLine(vPenAxis, vecUp(0).p, vecUp(180).p)
            g.DrawLine(vPenAxis, vecDown(0).p, vecDown(180).p)
            g.DrawLine(vPenAxis, vecUp(90).p, vecUp(270).p)
            g.DrawLine(vPenAxis, vecDown(90).p, vecDown(270).p)

            g.DrawLine(vPenAxis, vecUp(0).p, vecDown(0).p)
            g.DrawLine(vPenAxis, vecUp(180).p, vecDown(180).p)
            g.DrawLine(vPenAxis, vecUp(90).p, vecDown(90).p)
            g.DrawLine(vPenAxis, vecUp(270).p, vecDown(270).p)

            ' The arrow starts at the projected centre of the lower ring and points away from the
            ' upper ring's centre, 40 pixels long. Each centre is the midpoint of ring points 0
            ' and 180, rounded to integer pixels.
            If vDrawAxis Then
                Dim p1 As Point
                Dim p2 As Point
                p1.X = (vecUp(0).p.X + vecUp(180).p.X) / 2
                p1.Y = (vecUp(0).p.Y + vecUp(180).p.Y) / 2
                p2.X = (vecDown(0).p.X + vecDown(180).p.X) / 2
                p2.Y = (vecDown(0).p.Y + vecDown(180).p.Y) / 2

                ' Scale that makes the extension exactly 40 pixels. The 1e-12 keeps the division
                ' finite when both centres fall on the same pixel. For centres (100,50) and
                ' (100,150), kk = 0.4, so the tip lands at (100,190).
                Dim kk As Double = 40 / (System.Math.Sqrt((p2.X - p1.X) ^ 2 + (p2.Y - p1.Y) ^ 2) + 1.0E-12)
                p1.X = p2.X + kk * (p2.X - p1.X)
                p1.Y = p2.Y + kk * (p2.Y - p1.Y)
                ' Draw_Arrow is called with the start point, the tip, 16, 0.2792526803190927, the
                ' outline pen and True.
                Draw_Arrow(g, p2.X, p2.Y, p1.X, p1.Y, 16, 0.2792526803190927, vPen, True)

            End If

            g.Save()

        End Sub

    End Class

    ''' <summary>
    ''' Scene holder and renderer that owns the shape list, the view angles, the projected plot
    ''' range and the colour range.
    ''' </summary>
    Public Class Draw3D
        Public vFont As Font
        Public vBackColor As Color = Color.White
        Public vIsDrawColorBar As Boolean = True
        Public vBarWidth As Integer = 60


        ''' <summary>
        ''' 4x4 view matrix. TransMul reads only rows 0 and 1, and the entries at columns 2 and 3 of
        ''' those rows are never assigned, so they stay 0.
        ''' </summary>
        Dim vTransMatrix_(3, 3) As Double

        ''' <summary>
        ''' View angles in degrees, read by UpdateData on every call, so changing them takes effect
        ''' at the next UpdateData.
        ''' </summary>
        Public vFrontZ_ As Double = 165
        Public vTopZ_ As Double = 30

        ''' <summary>
        ''' Homogeneous weight multiplied by column 3 of the matrix.
        ''' </summary>
        Dim vW_ As Double = 1

        Dim vPlotMaxX_ As Double
        Dim vPlotMinX_ As Double
        Dim vPlotMaxY_ As Double
        Dim vPlotMinY_ As Double

        Dim vColorMax_ As Double
        Dim vColorMin_ As Double


        ''' <summary>
        ''' Holds the shapes as Object; members such as vType are resolved at run time, so items are
        ''' expected to be the shape classes above.
        ''' </summary>
        Dim vecListObj_ As New List(Of Object)

        ''' <summary>
        ''' Both angles are converted from degrees to radians before the sines and cosines are
        ''' taken.
        ''' </summary>
        Private Sub GetLookPosition(ByVal frontz As Double, ByVal topz As Double)
            frontz = frontz * Math.PI / 180
            topz = topz * Math.PI / 180
            Dim ex As Double = math_sin(frontz)
            Dim ez As Double = math_cos(frontz)
            Dim dx As Double = math_sin(topz)
            Dim dz As Double = math_cos(topz)
            ' Row 0 mixes only x and y, so the horizontal plot coordinate does not depend on z.
            ' Row 1 mixes x, y and z for the vertical coordinate, with z weighted by ez.
            vTransMatrix_(0, 0) = dz
            vTransMatrix_(0, 1) = dx
            vTransMatrix_(1, 0) = -ex * dx
            vTransMatrix_(1, 1) = ex * dz
            vTransMatrix_(1, 2) = ez
            vTransMatrix_(2, 0) = ez * dx
            vTransMatrix_(2, 1) = -ez * dz
            vTransMatrix_(2, 2) = ex
            vTransMatrix_(3, 3) = 1
        End Sub
        ''' <summary>
        ''' Writes the projected pair into the caller's two-element array, so one buffer is reused
        ''' for every point in UpdateData.
        ''' </summary>
        Private Sub TransMul(ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double, ByRef xy() As Double)
            xy(0) = vTransMatrix_(0, 0) * x1 + vTransMatrix_(0, 1) * y1 + vTransMatrix_(0, 2) * z1 + vTransMatrix_(0, 3) * vW_
            xy(1) = vTransMatrix_(1, 0) * x1 + vTransMatrix_(1, 1) * y1 + vTransMatrix_(1, 2) * z1 + vTransMatrix_(1, 3) * vW_
        End Sub


        ''' <summary>
        ''' Draw order follows insertion order, so later objects paint over earlier ones in DrawBit.
        ''' </summary>
        Sub AddObj(ByVal obj As Object)
            vecListObj_.Add(obj)
        End Sub

        Sub Init()

            '
            ' init color max,min
            '
            vColorMax_ = -1.0E+300
            ' -1e300 works as a "no point cloud found" marker. It is replaced by the first point's
            ' colour value of the first DrawPoints in the list, and the test below skips all
            ' colouring if it is still unset.
            For Each obj In vecListObj_
                If obj.vType = DrawType_E.Points_E Then
                    Dim dp As DrawPoints = obj
                    vColorMax_ = dp.vecPoints(0).colorValue
                    Exit For
                End If
            Next

            ' The range spans every point of every DrawPoints object, so all clouds share one
            ' colour scale.
            If vColorMax_ > -1.0E+200 Then
                vColorMin_ = vColorMax_
                For Each obj In vecListObj_
                    If obj.vType = DrawType_E.Points_E Then
                        Dim dp As DrawPoints = obj
                        For Each p As Point3D In dp.vecPoints
                            If p.colorValue > vColorMax_ Then
                                vColorMax_ = p.colorValue
                            ElseIf p.colorValue < vColorMin_ Then
                                vColorMin_ = p.colorValue
                            End If
                        Next
                    End If
                Next
                '
                ' init color
                Dim kc As Double = 767 / (vColorMax_ - vColorMin_ + 1.0E-12)
                ' kc maps the range onto 0..767, the input range of GetMapColor. For min 10 and
                ' max 20, kc is about 76.7, and a value of 12 gives ck 153, which maps to colour
                ' (0,102,255). The 1e-12 keeps kc finite when all values are equal, and then every
                ' point gets index 0.
                Dim ck As Integer
                For Each obj In vecListObj_
                    If obj.vType = DrawType_E.Points_E Then
                        Dim dp As DrawPoints = obj
                        For Each p As Point3D In dp.vecPoints
                            ck = kc * (p.colorValue - vColorMin_)
                            ' Values at or just above the maximum can round to 768, so they are
                            ' clamped. Nothing goes below zero, because every value is at least
                            ' the minimum.
                            If ck > 767 Then ck = 767
                            ' This overwrites any colour set earlier by SetPointColor.
                            p.color.Color = GetMapColor(ck)
                        Next
                    End If
                Next
            End If


        End Sub

        ''' <summary>
        ''' Must run after objects are added or the view angles change, and before DrawBit, because
        ''' DrawBit reads px/py and the plot bounds computed here.
        ''' </summary>
        Sub UpdateData()
            GetLookPosition(vFrontZ_, vTopZ_)
            Dim xy(1) As Double
            ' Projects every point of every recognised shape into px/py. Objects of other types
            ' are skipped.
            For Each obj In vecListObj_
                Dim tp As DrawType_E = obj.vType

                If tp = DrawType_E.Points_E Then
                    Dim d As DrawPoints = obj
                    For Each p In d.vecPoints
                        TransMul(p.x, p.y, p.z, xy)
                        p.px = xy(0) : p.py = xy(1)
                    Next
                ElseIf tp = DrawType_E.Cube_E Then
                    Dim d As DrawCube = obj
                    For Each p In d.vUpPoint
                        TransMul(p.x, p.y, p.z, xy)
                        p.px = xy(0) : p.py = xy(1)
                    Next
                    For Each p In d.vDownPoint
                        TransMul(p.x, p.y, p.z, xy)
                        p.px = xy(0) : p.py = xy(1)
                    Next
                ElseIf tp = DrawType_E.Cyclinder_E Then
                    Dim d As DrawCyclinder3D = obj
                    For Each p In d.vecUp
                        TransMul(p.x, p.y, p.z, xy)
                        p.px = xy(0) : p.py = xy(1)
                    Next
                    For Each p In d.vecDown
                        TransMul(p.x, p.y, p.z, xy)
                        p.px = xy(0) : p.py = xy(1)
                    Next
                ElseIf tp = DrawType_E.Polygon_E Then
                    Dim d As DrawPolygon = obj
                    For Each p In d.vecPoints
                        TransMul(p.x, p.y, p.z, xy)
                        p.px = xy(0) : p.py = xy(1)
                    Next
                End If
            Next

            ' The bounds are seeded from the first point of the first recognised object. With an
            ' empty list they keep their previous values.
            For Each obj In vecListObj_
                Dim tp As DrawType_E = obj.vType
                If tp = DrawType_E.Points_E Then
                    Dim d As DrawPoints = obj
                    vPlotMaxX_ = d.vecPoints(0).px
                    vPlotMaxY_ = d.vecPoints(0).py
                    Exit For
                ElseIf tp = DrawType_E.Cube_E Then
                    Dim d As DrawCube = obj
                    vPlotMaxX_ = d.vUpPoint(0).px
                    vPlotMaxY_ = d.vUpPoint(0).py
                    Exit For
                ElseIf tp = DrawType_E.Cyclinder_E Then
                    Dim d As DrawCyclinder3D = obj
                    vPlotMaxX_ = d.vecUp(0).px
                    vPlotMaxY_ = d.vecUp(0).py
                    Exit For
                ElseIf tp = DrawType_E.Polygon_E Then
                    Dim d As DrawPolygon = obj
                    vPlotMaxX_ = d.vecPoints(0).px
                    vPlotMaxY_ = d.vecPoints(0).py
                    Exit For
                End If
            Next
            vPlotMinX_ = vPlotMaxX_
            vPlotMinY_ = vPlotMaxY_

            ' Widens the seed across every projected point of every recognised object, giving the
            ' 2D range DrawBit scales to fit.
            For Each obj In vecListObj_
                Dim tp As DrawType_E = obj.vType
                If tp = DrawType_E.Points_E Then
                    Dim d As DrawPoints = obj
                    For Each p In d.vecPoints
                        If p.px > vPlotMaxX_ Then
                            vPlotMaxX_ = p.px
                        ElseIf p.px < vPlotMinX_ Then
                            vPlotMinX_ = p.px
                        End If
                        If p.py > vPlotMaxY_ Then
                            vPlotMaxY_ = p.py
                        ElseIf p.py < vPlotMinY_ Then
                            vPlotMinY_ = p.py
                        End If

                    Next
                ElseIf tp = DrawType_E.Cube_E Then

                    Dim d As DrawCube = obj
                    For Each p In d.vUpPoint
                        If p.px > vPlotMaxX_ Then
                            vPlotMaxX_ = p.px
                        ElseIf p.px < vPlotMinX_ Then
                            vPlotMinX_ = p.px
                        End If
                        If p.py > vPlotMaxY_ Then
                            vPlotMaxY_ = p.py
                        ElseIf p.py < vPlotMinY_ Then
                            vPlotMinY_ = p.py
                        End If
                    Next
                    For Each p In d.vDownPoint
                        If p.px > vPlotMaxX_ Then
                            vPlotMaxX_ = p.px
                        ElseIf p.px < vPlotMinX_ Then
                            vPlotMinX_ = p.px
                        End If
                        If p.py > vPlotMaxY_ Then
                            vPlotMaxY_ = p.py
                        ElseIf p.py < vPlotMinY_ Then
                            vPlotMinY_ = p.py
                        End If
                    Next

                ElseIf tp = DrawType_E.Cyclinder_E Then

                    Dim d As DrawCyclinder3D = obj
                    For Each p In d.vecUp
                        If p.px > vPlotMaxX_ Then
                            vPlotMaxX_ = p.px
                        ElseIf p.px < vPlotMinX_ Then
                            vPlotMinX_ = p.px
                        End If
                        If p.py > vPlotMaxY_ Then
                            vPlotMaxY_ = p.py
                        ElseIf p.py < vPlotMinY_ Then
                            vPlotMinY_ = p.py
                        End If
                    Next
                    For Each p In d.vecDown
                        If p.px > vPlotMaxX_ Then
                            vPlotMaxX_ = p.px
                        ElseIf p.px < vPlotMinX_ Then
                            vPlotMinX_ = p.px
                        End If
                        If p.py > vPlotMaxY_ Then
                            vPlotMaxY_ = p.py
                        ElseIf p.py < vPlotMinY_ Then
                            vPlotMinY_ = p.py
                        End If
                    Next
                ElseIf tp = DrawType_E.Polygon_E Then

                    Dim d As DrawPolygon = obj
                    For Each p In d.vecPoints
                        If p.px > vPlotMaxX_ Then
                            vPlotMaxX_ = p.px
                        ElseIf p.px < vPlotMinX_ Then
                            vPlotMinX_ = p.px
                        End If
                        If p.py > vPlotMaxY_ Then
                            vPlotMaxY_ = p.py
                        ElseIf p.py < vPlotMinY_ Then
                            vPlotMinY_ = p.py
                        End If
                    Next

                End If
            Next
        End Sub

        ''' <summary>
        ''' Applies one marker size to every point cloud in the scene and leaves other shapes alone.
        ''' </summary>
        Sub SetPointSize(ByVal v As Integer)
            For Each obj In vecListObj_
                If CType(obj.vType, DrawType_E) = DrawType_E.Points_E Then
                    Dim d As DrawPoints = obj
                    d.SetPointSize(v)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Renders the scene at its last UpdateData projection into a new bitmap of the given size.
        ''' Each shape's pixel positions are computed just before it draws.
        ''' </summary>
        Public Function DrawBit(ByVal width As Integer, ByVal height As Integer) As Bitmap
            Dim bit As New Bitmap(width, height)
            Dim g As Graphics = Graphics.FromImage(bit)

            ' r is a 20-pixel margin; h is the plot height left after margins at the top and
            ' bottom.
            Dim r As Integer = 20, w As Integer, h As Integer = height - r * 2

            g.Clear(vBackColor)
            ' With the colour bar, the plot width also gives up the bar width and one extra margin
            ' between plot and bar.
            If vIsDrawColorBar Then
                w = width - vBarWidth - 3 * r
            Else
                w = width - 2 * r
            End If

            ' Plotting is skipped when the area is 10 pixels or less in either direction; the
            ' colour bar is still drawn.
            If w > 10 And h > 10 Then
                Dim kx As Double = w / (vPlotMaxX_ - vPlotMinX_ + 1.0E-12)
                Dim ky As Double = h / (vPlotMaxY_ - vPlotMinY_ + 1.0E-12)
                Dim by As Integer = height - r
                ' Both axes use the smaller scale, so shapes keep their proportions. With width
                ' 400, height 300 and the bar on, w = 280 and h = 260. A px range of 10 and a py
                ' range of 5 give kx 28 and ky 52, so both become 28.
                If kx > ky Then
                    kx = ky
                Else
                    ky = kx
                End If

                For Each obj In vecListObj_
                    Dim tp As DrawType_E = obj.vType
                    If tp = DrawType_E.Points_E Then
                        Dim dp As DrawPoints = obj
                        For Each p In dp.vecPoints
                            ' Y is measured up from the bottom margin because screen Y grows
                            ' downward. Continuing the example, px 10 and py 5 land at (300,140).
                            p.p.X = r + kx * (p.px - vPlotMinX_)
                            p.p.Y = by - ky * (p.py - vPlotMinY_)
                        Next
                        dp.Draw(g)



                    ElseIf tp = DrawType_E.Cube_E Then
                        Dim dp As DrawCube = obj
                        For Each p In dp.vUpPoint

                            p.p.X = r + kx * (p.px - vPlotMinX_)
                            p.p.Y = by - ky * (p.py - vPlotMinY_)
                        Next
                        For Each p In dp.vDownPoint

                            p.p.X = r + kx * (p.px - vPlotMinX_)
                            p.p.Y = by - ky * (p.py - vPlotMinY_)
                        Next
                        dp.Draw(g)


                    ElseIf tp = DrawType_E.Cyclinder_E Then

                        Dim dp As DrawCyclinder3D = obj
                        For Each p In dp.vecUp
                            p.p.X = r + kx * (p.px - vPlotMinX_)
                            p.p.Y = by - ky * (p.py - vPlotMinY_)
                        Next
                        For Each p In dp.vecDown
                            p.p.X = r + kx * (p.px - vPlotMinX_)
                            p.p.Y = by - ky * (p.py - vPlotMinY_)
                        Next
                        dp.Draw(g)
                    ElseIf tp = DrawType_E.Polygon_E Then
                        Dim dp As DrawPolygon = obj
                        For Each p In dp.vecPoints
                            p.p.X = r + kx * (p.px - vPlotMinX_)
                            p.p.Y = by - ky * (p.py - vPlotMinY_)
                        Next
                        dp.Draw(g)
                    End If
                Next

            End If

            ' The bar is 100 stacked bands from blue-green at the bottom to red at the top,
            ' labelled with the colour range from Init.
            If vIsDrawColorBar Then
                ' Bands grow upward from the bottom of the bar at height - 2r. Each is (height -
                ' 4r)/100 tall, so the bar ends two margins below the top.
                Dim top As Double = height - r * 2
                Dim h2 As Double = (height - 4 * r) / 100

                ' Band heights are rounded to whole pixels. With height 300, h2 = 2.2 and c_h = 2,
                ' so the bar is drawn only when that rounding gives at least one pixel.
                Dim c_h As Integer = h2

                Dim ca As Double = 0
                ' The step makes band 1 use colour index 0 and band 100 use about 766. ca is
                ' rounded when passed to GetMapColor.
                Dim cb As Double = 766 / 99
                Dim ck1 As Integer = width - vBarWidth - r
                Dim b As New Drawing.SolidBrush(Color.Red)
                Dim ct As Integer
                Dim ct2 As Integer = 0
                If c_h > 0 Then
                    ' Because each band's height is rounded, successive tops can jump by more than
                    ' c_h. The clamp to ct2 (previous top minus c_h) moves a band down so it
                    ' touches the one below and leaves no gap.
                    For i As Integer = 1 To 100

                        b.Color = GetMapColor(ca)
                        ca = ca + cb
                        top = top - h2
                        ct = top
                        If ct < ct2 Then ct = ct2
                        ct2 = ct - c_h
                        g.FillRectangle(b, ck1, ct, vBarWidth, c_h)
                    Next
                    Dim sf As New StringFormat
                    sf.Alignment = StringAlignment.Center
                    ' The labels are centred horizontally over the bar.
                    ck1 = ck1 + vBarWidth / 2
                    Dim ff As Integer = 12
                    ' The maximum label sits 14 pixels above the top band, a gap sized for text
                    ' about 12 pixels high.
                    ct2 = ct2 - (ff + 2)
                    g.DrawString(GetValueStr(vColorMax_), vFont, Brushes.Black, New PointF(ck1, ct2), sf)

                    ' The minimum label sits just below the bottom of the bar, at height - 2r + 2.
                    ct2 = height - r - r + 2
                    g.DrawString(GetValueStr(vColorMin_), vFont, Brushes.Black, New PointF(ck1, ct2), sf)

                    g.Save()
                    sf.Dispose()
                End If
                b.Dispose()
            End If

            g.Dispose()
            Return bit
        End Function


        ''' <summary>
        ''' Piecewise colour ramp over 0..767. From 0 to 255 it goes cyan to blue, from 256 to 511
        ''' blue to magenta, and from 512 to 767 magenta to red. For example, 600 gives (255,0,167).
        ''' Values outside 0..767 would give colour components outside 0..255.
        ''' </summary>
        Private Function GetMapColor(ByVal v As Integer) As Color
            Dim b As Color
            If v < 256 Then
                b = Color.FromArgb(0, 255 - v, 255)
            ElseIf v < 512 Then
                b = Color.FromArgb(v - 256, 0, 255)
            Else
                b = Color.FromArgb(255, 0, 767 - v)
            End If

            Return b
        End Function


        ''' <summary>
        ''' Formats a label to about five significant figures, switching to mantissa-E-exponent form
        ''' when the decimal exponent is 3 or more in size.
        ''' </summary>
        Private Function GetValueStr(ByVal v As Double) As String
            Dim u As Double = Math.Abs(v)
            Dim gs As String
            ' Magnitudes below 1e-16 print as 0.
            If u < 1.0E-16 Then
                gs = "0"
            Else

                ' cz counts the powers of ten removed, leaving u in [1,10). For example,
                ' 0.000123456 gives u = 1.23456 and cz = -4.
                Dim cz As Integer = 0
                Do While u < 1
                    u = u * 10
                    cz = cz - 1
                Loop

                Do While u >= 10
                    u = u / 10
                    cz = cz + 1
                Loop

                ' Rounding to four decimals can push u up to 10. For example, 9.99996 rounds to
                ' 10, so u is divided again and cz goes up to keep the mantissa below 10.
                If Math.Round(u, 4) >= 10 Then
                    u = u / 10
                    cz = cz + 1
                End If
                gs = Math.Round(u, 4).ToString
                ' u is at least 1, so only zeros after the decimal point can be trailing here.
                Do While gs.EndsWith("0")
                    gs = Mid(gs, 1, gs.Length - 1)
                Loop

                ' Small exponents are written out in full: -45.6 gives mantissa 4.56 and cz 1, so
                ' it prints as -45.6, while 0.000123456 prints as 1.2346E-4.
                If Math.Abs(cz) < 3 Then
                    gs = (CDbl(gs) * (10 ^ cz)).ToString
                Else
                    gs = gs + "E" + cz.ToString

                End If

                If v < 0 Then
                    gs = "-" + gs
                End If
            End If

            GetValueStr = gs
        End Function


    End Class

End Module
