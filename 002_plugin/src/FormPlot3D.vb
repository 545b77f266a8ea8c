''' <summary>
''' 3D绘图: the window of the plot3, plotpoint3d, surf, surf2, contour, cloud and cloud2 commands.
''' Each entry i draws the matrices Matrix_X(i), Matrix_Y(i), Matrix_Z(i) by DrawType(i): 0 lines
''' through the points, -1 points, 2 and 16 a surface mesh coloured by height, 4 contour-like
''' coloured cells, 1 and 8 a coloured point cloud. The view turns by Look1 (azimuth) and Look2
''' (angle from the vertical) in degrees; dragging with the mouse turns it, the wheel zooms.
''' </summary>
Public Class FormPlot3D
    Inherits Form

    Public DrawType() As Integer = New Integer() {}
    Public Matrix_X() As Matrix = New Matrix() {}
    Public Matrix_Y() As Matrix = New Matrix() {}
    Public Matrix_Z() As Matrix = New Matrix() {}
    ''' <summary>Azimuth of the view in degrees.</summary>
    Public Look1 As Double = -60
    ''' <summary>Angle of the view from the vertical in degrees (0 looks straight down on the x-y plane).</summary>
    Public Look2 As Double = 60

    Private zoom_ As Double = 1
    Private dragFrom_ As Point
    Private dragging_ As Boolean

    Public Sub New()
        Text = "3D绘图"
        Width = 640
        Height = 520
        BackColor = Color.White
        DoubleBuffered = True
    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        dragFrom_ = e.Location
        dragging_ = True
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        dragging_ = False
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        If Not dragging_ Then Exit Sub
        Look1 += (e.X - dragFrom_.X) * 0.5
        Look2 = Math.Max(0, Math.Min(180, Look2 - (e.Y - dragFrom_.Y) * 0.5))
        dragFrom_ = e.Location
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
        MyBase.OnMouseWheel(e)
        zoom_ *= If(e.Delta > 0, 1.1, 1 / 1.1)
        Invalidate()
    End Sub

    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)
        Invalidate()
    End Sub

    ''' <summary>The bitmap of the current view (for saving and tests).</summary>
    Public Function GetImage() As Bitmap
        Dim bmp As New Bitmap(Math.Max(ClientSize.Width, 1), Math.Max(ClientSize.Height, 1))
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(BackColor)
            Draw(g, bmp.Width, bmp.Height)
        End Using
        Return bmp
    End Function

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        Draw(e.Graphics, ClientSize.Width, ClientSize.Height)
    End Sub

    Private Sub Draw(g As Graphics, w As Integer, h As Integer)
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Dim n As Integer = Math.Min(Math.Min(Matrix_X.Length, Matrix_Y.Length), Math.Min(Matrix_Z.Length, DrawType.Length))
        If n = 0 Then Exit Sub
        ' bounds of all data, to scale into a unit cube
        Dim mn(2) As Double, mx(2) As Double
        For k As Integer = 0 To 2
            mn(k) = Double.PositiveInfinity : mx(k) = Double.NegativeInfinity
        Next
        For i As Integer = 0 To n - 1
            For Each m As Matrix In New Matrix() {Matrix_X(i), Matrix_Y(i), Matrix_Z(i)}
                If m Is Nothing Then Exit Sub
            Next
            Dim ms() As Matrix = {Matrix_X(i), Matrix_Y(i), Matrix_Z(i)}
            For k As Integer = 0 To 2
                For Each v As Double In ms(k).K1
                    If Double.IsNaN(v) OrElse Double.IsInfinity(v) Then Continue For
                    mn(k) = Math.Min(mn(k), v) : mx(k) = Math.Max(mx(k), v)
                Next
            Next
        Next
        For k As Integer = 0 To 2
            If Double.IsInfinity(mn(k)) Then mn(k) = 0 : mx(k) = 1
            If mx(k) = mn(k) Then mx(k) = mn(k) + 1
        Next
        Dim az As Double = Look1 * Math.PI / 180, el As Double = (90 - Look2) * Math.PI / 180
        Dim scale As Double = Math.Min(w, h) * 0.38 * zoom_
        Dim project As Func(Of Double, Double, Double, PointF) =
            Function(x, y, z)
                Dim ux As Double = (x - mn(0)) / (mx(0) - mn(0)) - 0.5
                Dim uy As Double = (y - mn(1)) / (mx(1) - mn(1)) - 0.5
                Dim uz As Double = (z - mn(2)) / (mx(2) - mn(2)) - 0.5
                Dim px As Double = ux * Math.Cos(az) - uy * Math.Sin(az)
                Dim py As Double = ux * Math.Sin(az) + uy * Math.Cos(az)
                Dim sx As Double = px
                Dim sy As Double = -(uz * Math.Cos(el) - py * Math.Sin(el))
                Return New PointF(CSng(w / 2 + sx * scale), CSng(h / 2 + sy * scale))
            End Function
        Dim colorOf As Func(Of Double, Color) =
            Function(z)
                Dim t As Double = (z - mn(2)) / (mx(2) - mn(2))
                If Double.IsNaN(t) Then t = 0
                t = Math.Max(0, Math.Min(1, t))
                Return Color.FromArgb(CInt(255 * t), CInt(255 * (1 - Math.Abs(2 * t - 1))), CInt(255 * (1 - t)))
            End Function
        ' axes
        Using ap As New Pen(Color.Gray, 1)
            Dim o As PointF = project(mn(0), mn(1), mn(2))
            g.DrawLine(ap, o, project(mx(0), mn(1), mn(2)))
            g.DrawLine(ap, o, project(mn(0), mx(1), mn(2)))
            g.DrawLine(ap, o, project(mn(0), mn(1), mx(2)))
            Using f As New Font(FontFamily.GenericSansSerif, 9)
                g.DrawString("x", f, Brushes.Gray, project(mx(0), mn(1), mn(2)))
                g.DrawString("y", f, Brushes.Gray, project(mn(0), mx(1), mn(2)))
                g.DrawString("z", f, Brushes.Gray, project(mn(0), mn(1), mx(2)))
            End Using
        End Using
        For i As Integer = 0 To n - 1
            Dim X(,) As Double = Matrix_X(i).K1, Y(,) As Double = Matrix_Y(i).K1, Z(,) As Double = Matrix_Z(i).K1
            If X.Length <> Y.Length OrElse X.Length <> Z.Length Then Continue For
            Dim r As Integer = X.GetLength(0), c As Integer = X.GetLength(1)
            Select Case DrawType(i)
                Case 0
                    Dim pts As New List(Of PointF)
                    For a As Integer = 0 To r - 1
                        For b As Integer = 0 To c - 1
                            pts.Add(project(X(a, b), Y(a, b), Z(a, b)))
                        Next
                    Next
                    If pts.Count > 1 Then
                        Using p As New Pen(Color.Blue, 1.5F)
                            g.DrawLines(p, pts.ToArray)
                        End Using
                    End If
                Case 2, 16
                    For a As Integer = 0 To r - 1
                        For b As Integer = 0 To c - 1
                            Dim p0 As PointF = project(X(a, b), Y(a, b), Z(a, b))
                            Using p As New Pen(colorOf(Z(a, b)), 1)
                                If b < c - 1 Then g.DrawLine(p, p0, project(X(a, b + 1), Y(a, b + 1), Z(a, b + 1)))
                                If a < r - 1 Then g.DrawLine(p, p0, project(X(a + 1, b), Y(a + 1, b), Z(a + 1, b)))
                            End Using
                        Next
                    Next
                Case 4
                    For a As Integer = 0 To r - 2
                        For b As Integer = 0 To c - 2
                            Dim quad() As PointF = {project(X(a, b), Y(a, b), Z(a, b)), project(X(a, b + 1), Y(a, b + 1), Z(a, b + 1)),
                                                   project(X(a + 1, b + 1), Y(a + 1, b + 1), Z(a + 1, b + 1)), project(X(a + 1, b), Y(a + 1, b), Z(a + 1, b))}
                            Using br As New SolidBrush(colorOf((Z(a, b) + Z(a + 1, b + 1)) / 2))
                                g.FillPolygon(br, quad)
                            End Using
                        Next
                    Next
                Case Else
                    For a As Integer = 0 To r - 1
                        For b As Integer = 0 To c - 1
                            Dim p0 As PointF = project(X(a, b), Y(a, b), Z(a, b))
                            Using br As New SolidBrush(If(DrawType(i) = -1, Color.Blue, colorOf(Z(a, b))))
                                g.FillEllipse(br, p0.X - 2, p0.Y - 2, 4, 4)
                            End Using
                        Next
                    Next
            End Select
        Next
    End Sub
End Class
