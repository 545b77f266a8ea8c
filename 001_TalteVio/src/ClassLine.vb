Imports System.Drawing

''' <summary>
''' 曲线数据: the x and y points of one curve of DrawCurve, with its pen, its data-point marks and
''' the index range and extremes that the drawing uses.
''' </summary>
Public Class ClassLine
    Public Name As String = ""
    Public Pen As Pen = New Pen(Color.Blue, 1)
    ''' <summary>First and last point drawn; setting x resets them to the whole curve.</summary>
    Public StartIndex As Integer = 0
    Public EndIndex As Integer = -1
    Public Max_x As Double, Min_x As Double, Max_y As Double, Min_y As Double
    Public IsShowLine As Boolean = True
    Public IsShowDataPoint As Boolean = False
    Public YAxisIsLeft As Boolean = True
    ''' <summary>Points in each closed polygon when DrawCurve draws polygons.</summary>
    Public PoltLineN As Integer = 3
    Public isDrawCurve As Boolean = False
    ''' <summary>Mark of each data point: 0 square, 1 circle, 2 to 4 polygons.</summary>
    Public DataPoint_Type As Integer = 0
    Public DataPoint_Size As Integer = 6
    Public DataPoint_IsFill As Boolean = True
    Public DataPoint_Pen As Pen = New Pen(Color.Blue, 1)
    Public DataPoint_FillColor As SolidBrush = New SolidBrush(Color.Blue)
    Public X_Is_Incremental As Boolean = True
    Public X_IsMonotone As Boolean = False
    Public y() As Double = {}

    Private x_() As Double = {}
    Public Property x As Double()
        Get
            Return x_
        End Get
        Set(value As Double())
            x_ = value
            StartIndex = 0
            EndIndex = If(value Is Nothing, -1, value.Length - 1)
        End Set
    End Property

    ''' <summary>
    ''' Max_x, Min_x, Max_y and Min_y over the points StartIndex to EndIndex.
    ''' </summary>
    Public Sub GetMaxMin()
        Dim i0 As Integer = Math.Max(StartIndex, 0)
        Dim i1 As Integer = EndIndex
        If x_ IsNot Nothing Then i1 = Math.Min(i1, x_.Length - 1)
        If y IsNot Nothing Then i1 = Math.Min(i1, y.Length - 1)
        If i1 < i0 Then Return
        Max_x = x_(i0) : Min_x = x_(i0) : Max_y = y(i0) : Min_y = y(i0)
        For i As Integer = i0 + 1 To i1
            If x_(i) > Max_x Then Max_x = x_(i)
            If x_(i) < Min_x Then Min_x = x_(i)
            If y(i) > Max_y Then Max_y = y(i)
            If y(i) < Min_y Then Min_y = y(i)
        Next
    End Sub
End Class
