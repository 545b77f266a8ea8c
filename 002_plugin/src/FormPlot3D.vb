Imports System.Drawing.Drawing2D

''' <summary>
''' The 3D plot window of Plot3D (FormNumber.RegexSearch.vb): one X, Y, Z matrix triple per set, drawn as
''' DrawType says: 0 lines (plot3, one per column), -1 points (plotpoint3d), 1 cloud (coloured
''' cells), 2 surf (coloured cells with mesh), 4 contour lines, 8 cloud2 and 16 surf2 (cells shaded
''' between their corner colours). Colours run blue (low z) to red (high z). Drag to turn the view.
''' </summary>
Public Class FormPlot3D
    Inherits Form

    Public DrawType() As Integer
    Public Matrix_X() As Matrix
    Public Matrix_Y() As Matrix
    Public Matrix_Z() As Matrix
    ''' <summary>Turn about the z axis in degrees; -90 puts x to the right and y upwards.</summary>
    Public Look1 As Double = -60
    ''' <summary>Tilt from the top view in degrees; 0 looks straight down the z axis.</summary>
    Public Look2 As Double = 60

    Private lo(2), hi(2) As Double
    Private lastMouse As Point

    Public Sub New()
        Text = "三维绘图"
        Width = 640 : Height = 520
        BackColor = Color.White
        DoubleBuffered = True
        ResizeRedraw = True
    End Sub

    ''' <summary>Screen point of (x, y, z), the box scaled to a cube; depth grows away from the viewer.</summary>
    Private Function Project(ByVal x As Double, ByVal y As Double, ByVal z As Double, ByRef depth As Double) As PointF
        Dim p() As Double = {x, y, z}
        For i As Integer = 0 To 2
            p(i) = If(hi(i) > lo(i), 2 * (p(i) - lo(i)) / (hi(i) - lo(i)) - 1, 0)
        Next
        Dim a As Double = (Look1 + 90) * Math.PI / 180, t As Double = Look2 * Math.PI / 180
        Dim xr As Double = p(0) * Math.Cos(a) - p(1) * Math.Sin(a)
        Dim yr As Double = p(0) * Math.Sin(a) + p(1) * Math.Cos(a)
        depth = yr * Math.Sin(t) - p(2) * Math.Cos(t)
        Dim sc As Double = 0.3 * Math.Min(ClientSize.Width, ClientSize.Height)
        Return New PointF(CSng(ClientSize.Width / 2 + xr * sc), CSng(ClientSize.Height / 2 - (yr * Math.Cos(t) + p(2) * Math.Sin(t)) * sc))
    End Function

    Private Shared Function ColorOf(ByVal c As Double) As Color
        If Double.IsNaN(c) Then c = 0.5
        Dim f = Function(v As Double) CInt(255 * Math.Max(0, Math.Min(1, 1.5 - Math.Abs(v))))
        Return Color.FromArgb(f(4 * c - 3), f(4 * c - 2), f(4 * c - 1))
    End Function

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        If DrawType Is Nothing Then Exit Sub
        Dim g As Graphics = e.Graphics, d As Double
        g.SmoothingMode = SmoothingMode.AntiAlias
        Dim ms()() As Matrix = {Matrix_X, Matrix_Y, Matrix_Z}
        For i As Integer = 0 To 2
            lo(i) = Double.MaxValue : hi(i) = Double.MinValue
            For Each m As Matrix In ms(i)
                For Each v As Double In m.K1
                    If Not Double.IsNaN(v) Then lo(i) = Math.Min(lo(i), v) : hi(i) = Math.Max(hi(i), v)
                Next
            Next
        Next
        ' The axes from the low corner of the box, each labelled with its range.
        Dim o As PointF = Project(lo(0), lo(1), lo(2), d)
        Dim ends() As PointF = {Project(hi(0), lo(1), lo(2), d), Project(lo(0), hi(1), lo(2), d), Project(lo(0), lo(1), hi(2), d)}
        For i As Integer = 0 To 2
            g.DrawLine(Pens.Gray, o, ends(i))
            g.DrawString("xyz".Substring(i, 1) & " [" & lo(i).ToString("G4") & ", " & hi(i).ToString("G4") & "]", Font, Brushes.Black, ends(i))
        Next
        Dim zr As Double = If(hi(2) > lo(2), hi(2) - lo(2), 1)
        For k As Integer = 0 To DrawType.Length - 1
            Dim X(,) As Double = Matrix_X(k).K1, Y(,) As Double = Matrix_Y(k).K1, Z(,) As Double = Matrix_Z(k).K1
            Dim r As Integer = X.GetLength(0), c As Integer = X.GetLength(1)
            Dim pc As Color = ColorOf(If(DrawType.Length = 1, 0.0, k / (DrawType.Length - 1)))
            Select Case DrawType(k)
                Case 0, -1
                    ' A vector is one line; a matrix gives one line per column.
                    Dim lines As Integer = If(r = 1 OrElse c = 1, 1, c)
                    Dim per As Integer = X.Length \ lines
                    For ln As Integer = 0 To lines - 1
                        Dim pts(per - 1) As PointF
                        For q As Integer = 0 To per - 1
                            Dim i As Integer = If(lines = 1, q \ c, q), j As Integer = If(lines = 1, q Mod c, ln)
                            pts(q) = Project(X(i, j), Y(i, j), Z(i, j), d)
                            If DrawType(k) = -1 Then g.FillEllipse(New SolidBrush(pc), pts(q).X - 3, pts(q).Y - 3, 6, 6)
                        Next
                        If DrawType(k) = 0 AndAlso per > 1 Then g.DrawLines(New Pen(pc, 1.5F), pts)
                    Next
                Case 4
                    ' Marching squares: ten levels, each cell edge crossing joined within the cell.
                    For lv As Integer = 1 To 10
                        Dim zl As Double = lo(2) + zr * lv / 11
                        Dim pen As New Pen(ColorOf(lv / 11), 1.5F)
                        For i As Integer = 0 To r - 2
                            For j As Integer = 0 To c - 2
                                Dim ci() As Integer = {i, i, i + 1, i + 1}, cj() As Integer = {j, j + 1, j + 1, j}
                                Dim cut As New List(Of PointF)
                                For q As Integer = 0 To 3
                                    Dim z0 As Double = Z(ci(q), cj(q)), z1 As Double = Z(ci((q + 1) Mod 4), cj((q + 1) Mod 4))
                                    If (z0 < zl) <> (z1 < zl) Then
                                        Dim t As Double = (zl - z0) / (z1 - z0)
                                        Dim q1 As Integer = (q + 1) Mod 4
                                        cut.Add(Project(X(ci(q), cj(q)) + t * (X(ci(q1), cj(q1)) - X(ci(q), cj(q))),
                                                        Y(ci(q), cj(q)) + t * (Y(ci(q1), cj(q1)) - Y(ci(q), cj(q))), zl, d))
                                    End If
                                Next
                                For q As Integer = 0 To cut.Count - 2 Step 2
                                    g.DrawLine(pen, cut(q), cut(q + 1))
                                Next
                            Next
                        Next
                    Next
                Case Else
                    ' Cells drawn far to near, coloured by z; 8 and 16 shade between the corners.
                    Dim cells As New List(Of KeyValuePair(Of Double, Integer))
                    For i As Integer = 0 To r - 2
                        For j As Integer = 0 To c - 2
                            Dim dm As Double = 0
                            For Each q In {New Point(i, j), New Point(i, j + 1), New Point(i + 1, j + 1), New Point(i + 1, j)}
                                Project(X(q.X, q.Y), Y(q.X, q.Y), Z(q.X, q.Y), d) : dm += d
                            Next
                            If Not Double.IsNaN(dm) Then cells.Add(New KeyValuePair(Of Double, Integer)(dm, i * c + j))
                        Next
                    Next
                    cells.Sort(Function(a, b) b.Key.CompareTo(a.Key))
                    For Each cell In cells
                        Dim i As Integer = cell.Value \ c, j As Integer = cell.Value Mod c
                        Dim ci() As Integer = {i, i, i + 1, i + 1}, cj() As Integer = {j, j + 1, j + 1, j}
                        Dim pts(3) As PointF, cols(3) As Color, zm As Double = 0
                        For q As Integer = 0 To 3
                            pts(q) = Project(X(ci(q), cj(q)), Y(ci(q), cj(q)), Z(ci(q), cj(q)), d)
                            cols(q) = ColorOf((Z(ci(q), cj(q)) - lo(2)) / zr)
                            zm += Z(ci(q), cj(q)) / 4
                        Next
                        If DrawType(k) = 8 OrElse DrawType(k) = 16 Then
                            Using br As New PathGradientBrush(pts)
                                br.CenterColor = ColorOf((zm - lo(2)) / zr)
                                br.SurroundColors = cols
                                g.FillPolygon(br, pts)
                            End Using
                        Else
                            g.FillPolygon(New SolidBrush(ColorOf((zm - lo(2)) / zr)), pts)
                        End If
                        If DrawType(k) = 2 OrElse DrawType(k) = 16 Then g.DrawPolygon(Pens.Black, pts)
                    Next
            End Select
        Next
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        lastMouse = e.Location
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        If e.Button <> MouseButtons.Left Then Exit Sub
        Look1 += (e.X - lastMouse.X) * 0.5
        Look2 = Math.Max(0, Math.Min(180, Look2 - (e.Y - lastMouse.Y) * 0.5))
        lastMouse = e.Location
        Invalidate()
    End Sub

End Class
