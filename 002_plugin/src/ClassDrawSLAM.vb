''' <summary>
''' Plain data holder for drawing one set of items: a 3×3 matrix and 3-vector per entry in R and T,
''' x/y/z coordinates with xd/yd counterparts, screen points with per-point show flags, five-point
''' outlines per entry, pens, brushes, sizes and show switches. It has no methods, and every array
''' starts with one element, so users must ReDim before filling.
''' </summary>
Public Class ClassDrawSLAM
    Public R(0, 2, 2) As Double
    Public T(0, 2) As Double
    Public x(0) As Double
    Public y(0) As Double
    Public z(0) As Double
    Public xd(0) As Double
    Public yd(0) As Double
    Public CenterSolidBrush As System.Drawing.SolidBrush
    Public CenterSize As Int32 = 6
    Public PoseColorPen As System.Drawing.Pen
    Public IsShow As Boolean = True
    Public IsDrawKF As Boolean = True
    Public IsDrawPose As Boolean = True
    Public IsKF As Boolean = True
    Public Name As String = ""
    Public Index As Int32 = 0
    Public Point(0) As System.Drawing.Point
    Public IsShowLine As Boolean = False
    Public IsShowID As Boolean = False  ' 是否显示点的ID
    Public LinePen As System.Drawing.Pen
    Public PointIsShow(0) As Boolean ' 记录每个点是否显示
    Public PosePoint(0, 4) As System.Drawing.Point
    Public Pose_x(0, 4) As Double
    Public Pose_y(0, 4) As Double
    Public PoseRectangle_x(0, 4) As Double
    Public PoseRectangle_y(0, 4) As Double
    Public PoseRectangle_z(0, 4) As Double
    Public PoseSize As Double = 2
    Public L As Int32 = 6
End Class
