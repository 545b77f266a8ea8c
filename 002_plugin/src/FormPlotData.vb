' Declares the form's menu items and toolbar button, plus the drawing and pointer state its
' handlers share: several bitmaps, pens and brushes, colour-weight and search settings, and flags
' for the mouse and Ctrl key. Construction runs InitializeComponent. Dispose releases the
' component container before handing off to the base form. MouseShow and MouseShowEnum use the
' same unsigned numbering, so a mode stored in MouseShow can be tested against the enum's named
' values.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormPlotData
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes the base form's cleanup run even if disposing the container
        ' throws.
        Try
            ' The container is released only on an explicit Dispose (disposing True), not during
            ' finalization, and the null check covers the case where no components were ever
            ' registered.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents 颜色容差ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 最大差值ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 亮度权重ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents 色调权重ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents 饱和度权重ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents 获取数据ToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents 获取ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents 间隔值ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents 范围值ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents 颜色拾取ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 开启ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 关闭ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents 鼠标跟随ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 搜索起点ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents 应用ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 取消ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 颜色ToolStripMenuItem3 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As ToolStripMenuItem
    Friend WithEvents ToolStripButton_rect As ToolStripButton

    Dim BitOld As Bitmap
    Dim BitTemp As Bitmap
    Dim BitTemp2 As Bitmap
    Dim BitTemp3 As Bitmap
    ''' <summary>
    ''' Zero has no MouseShowEnum member, so while nothing is selected, comparisons against Arrow,
    ''' Rect or Eyedropper never match.
    ''' </summary>
    Dim MouseShow As UInteger = 0 '0:无 1:位置 2:坐标 3:标值
    ''' <summary>
    ''' Names for the MouseShow modes: Arrow the position cross, Rect the search rectangle,
    ''' Eyedropper the colour pick.
    ''' </summary>
    Private Enum MouseShowEnum As UInteger
        Arrow = 1
        Rect = 2
        Eyedropper = 3
    End Enum
    Dim PenDraw As New Pen(Brushes.DarkRed, 2) '曲线画笔
    Dim MoveInteral As Integer = -1 '哪个标定点在移动 -1代表没有！
    Dim Color_x, Color_y, Color_x2, Color_y2 As Integer
    Dim Value_Inter, Value_Inter_Max As Integer
    Dim Draw10Pen As New Pen(Brushes.Red, 1)
    Dim TimeStart As Integer = 0
    Dim PointBrush As Brush = Brushes.Black
    Dim PointSize As Integer = 3

    Dim Brightness_Weight, Hue_Weight, Saturation_Weight, Color_MaxValue As Single
    Dim Search_X, Search_Y As Integer
    Dim SearchApplay As Boolean = False
    Dim SearchColor As Brush = Brushes.Black

    Dim GrayValue As Integer = 192
    Dim IsShowPoint As Boolean = True '是否显示标定点
    Dim IsInPicture As Boolean '人在不在picturebox里
    Dim MouseIsMove As Boolean   '鼠标是不是在移动。为了处理聚焦的问题
    Dim MouseLeftDown As Boolean = False '鼠标是不是按下了，左键和右键按下都至少有一个就算按下了
    Dim CtrlDown As Boolean = False '控制键按下了

    Dim MouseLocation As Point '鼠标所在的屏幕位置
    Dim Melocation As Point '鼠标在图片上的位置

    ''' <summary>
    ''' VB runs field initializers such as PenDraw and Draw10Pen before this body, so they already
    ''' exist when InitializeComponent builds the controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
