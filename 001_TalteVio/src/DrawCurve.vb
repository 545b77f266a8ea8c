' Declares the state of a curve-drawing UserControl: references to outside objects and forms, a
' helper bitmap with plot-area geometry, axis ranges, steps, start points and zoom factors, an
' object for moving a curve, and context-menu items. The block is marked as designer-generated and
' holds field declarations only, so behaviour lives in the class's other partial parts.
Imports System.ComponentModel

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class DrawCurve
    Inherits UserControl

    ''' <summary>
    ''' These three references are Public, so code outside the control can assign them directly.
    ''' </summary>
    Public FunCall As FunCalls                              '外部函数
    Public formObj As Form                                  '调用窗体
    Public formPlot As Form                                 '窗体对象
    Dim bitCopy As Bitmap                                   '辅助图片
    Dim Bit_x, Bit_y As Integer                             '选择层起点
    ''' <summary>
    ''' The left plot area is held as separate integer x, y, width and height values rather than as
    ''' a Rectangle.
    ''' </summary>
    Dim Bit_Draw_x, Bit_Draw_y, Bit_Draw_w, Bit_Draw_h As Integer   '左侧绘图区
    Dim DrawRightYAxis_x As Integer                                        '右Y轴起始位置
    Dim DrawXAxis_y As Integer                                          'X轴起始位置
    Dim Mouse_xy As Integer                                             '鼠标位置(值-X,0-Y轴,1-右Y轴)
    Dim MouseMax, MouseMin As Double                                    '鼠标松开图片时的最大最小值

    '### X轴及左右Y轴的最大最小值
    Public MaxX, MaxYLeft As Double                                                '起点左上角的最大值(右Y轴)
    Public MinX, MinYLeft As Double                                                 '起点右下角的最小值(Y轴)
    ''' <summary>
    ''' The left and right Y axes each keep their own maximum, minimum, step, start and zoom, while
    ''' X has one set.
    ''' </summary>
    Public MaxYRight, MinYRight As Double                                           '右下角的最小值
    Public X_Step, Y_Left_Step, Y_Right_Step As Double                                '步长
    Public X_Start, Y_left_Start, Y_Right_Start As Double                            '起始点
    Public Zoom_Y_Left, Zoom_Y_Right As Double                                          '缩放比例
    Public Zoom_X As Double
    '### 路径
    '### 坐标检测参数
    Dim MoveXY_Line As ClassLine                            '移动曲线的对象
    '### 选择区
    '### 曲线
    '##  友全变量
    '###友全结构
    Private components As IContainer

    ''' <summary>
    ''' Each item is declared WithEvents, so handler methods can attach to its events through
    ''' Handles clauses.
    ''' </summary>
    Friend WithEvents ToolStripMenuItem14 As ToolStripMenuItem
    Friend WithEvents 开启ToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem17 As ToolStripSeparator
    Friend WithEvents 颜色ToolStripMenuItem6 As ToolStripMenuItem
    Friend WithEvents 线宽ToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents ToolStrip窗口尺寸 As ToolStripMenuItem
    Friend WithEvents 起始位置ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 起始位置ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents 起始位置ToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents 坐标间隔ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 坐标间隔ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents 坐标间隔ToolStripMenuItem2 As ToolStripMenuItem
End Class
