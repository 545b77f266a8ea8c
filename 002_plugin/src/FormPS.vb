Imports MathSword
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FormPS
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents 直接截屏ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    '图片替换颜色中的相近度
    '颜色替换，把A颜色替换为B颜色

    'DrawType：
    '0、不绘制
    '1、绘制图层文本
    '2、绘制图层图像
    '3、绘制图层坐标
    '4、绘制图层直线
    '5、绘制图层多边形
    '6、绘制图层曲线
    ''' <summary>
    ''' Mouse_x and Mouse_y start at 0, which is also a valid pixel position. They cannot show that
    ''' no mouse position has been recorded yet.
    ''' </summary>
    Private Mouse_x As Integer
    Private Mouse_y As Integer


    ''' <summary>
    ''' Long is 64 bits, so it can hold tick or millisecond counts that would overflow an Integer.
    ''' </summary>
    Private TimeLong As Long
    ''' <summary>
    ''' Bitmap holds an unmanaged GDI+ image. Dispose the old bitmap in bit0 or BitCut before
    ''' assigning a new one, or the memory stays held until finalization.
    ''' </summary>
    Private bit0 As Bitmap
    Private BitCut As Bitmap

    '选取相关
    '选区取值需要使用Select_*1、*2的四个参数，绘制时，需要与最新的位图数据进行结合，因为选区已经包含了图像的选取信息
    Private Select_x1 As Integer
    Private Select_y1 As Integer
    Private Select_x2 As Integer
    Private Select_y2 As Integer
    Private IsChange As Boolean


    Private Line_x As Integer
    Private Line_y As Integer


    ''' <summary>
    ''' As a structure, Position_open starts at (0, 0), not Nothing.
    ''' </summary>
    Private Position_open As Point

    '函数参数
    Private Pie_Position As Byte
    '暂存直线的角度，与描点方式的第八种方式搭配使用
    Private drawLinek As Double
End Class
