' Holds the drawing state of the form as fields with starting values: colors, grayscale weights,
' the layer array, selection, text, pen and brush settings, shape sizes and a private font
' collection. The constructor builds the designer controls, and Dispose releases designer
' components before the base form cleans up.
Imports System.Drawing.Text

Partial Public Class FormPS
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的

    Private replaceColorV As Byte = 6
    Private colorA As Color = Color.FromArgb(0, 0, 0)
    Private colorB As Color = Color.FromArgb(0, 0, 0)
    ''' <summary>
    ''' The three weights sum to 1.0, so a weighted sum of byte channels stays within 0 to 255.
    ''' </summary>
    Private grayR As Single = 0.299F
    Private grayG As Single = 0.587F
    Private grayB As Single = 0.114F

    ''' <summary>
    ''' A VB upper bound of 0 gives one element, initially Nothing.
    ''' </summary>
    Private Layer(0) As Class_PS '图层
    Public DrawType As Byte = 0

    ''' <summary>
    ''' Starts below every valid array index.
    ''' </summary>
    Private SelectLayerIndex As Integer = -1
    Private Select_P(0) As Point
    Private SelectLine As New Pen(Color.Black, 1)
    ''' <summary>
    ''' Font here is the form's inherited Font, read when the field initializers run inside the
    ''' constructor.
    ''' </summary>
    Private TextFont As New Font(Font.FontFamily, 12)
    Private TextColor As New SolidBrush(Color.Black)
    Private TextAngle As Single = 0

    Private DrawLineColor As New Pen(New SolidBrush(Color.Red), 2)
    Private DrawLineFill As New SolidBrush(Color.Red)

    Private Line_Is_Fill As Boolean = False
    Private LinePoint(0) As Point
    Private Shift_Key As Boolean = False
    Private Image_Is_From_Layer As Boolean = True
    Private IsLeft As Boolean = False

    Private Table_Row As Integer = 5
    Private Table_Col As Integer = 6

    Private Line_IsClose As Boolean = False
    Private Curve_IsClose As Boolean = False

    Private Circle_Rate As Double = 1
    Private Arrow_Length As Integer = 28
    ''' <summary>
    ''' 15 degrees in radians, about 0.2618.
    ''' </summary>
    Private Arrow_Angle As Double = 15 / 180 * Math.PI
    Private Test_Length_Rate As Double = 1
    Private Pie_Is_Fill As Boolean = False
    Private Pie_N As Integer = 0

    Private isLineJianTou As Boolean = True
    Private isLinesJianTou As Boolean = False
    Private isShowCircle_ As Boolean = True

    Private KuoHao_r As Integer = 16
    Private KuoHao_r2 As Integer = 16
    Private PingXingSiBianXing_Angle As Integer = 60
    Private DJSBX_r As Integer = 16

    Private transparency_ As Integer = 100

    Private vecArray_ As New ArrayList()
    Private tempType_ As Byte = 0
    Private drawPointSize_ As Integer = 6
    Private drawPointType_ As Byte = 1
    Private drawLineAngle As Double = -6.5973445725385655

    Private rectHeight_ As Double = 297
    Private rectWidth_ As Double = 210

    Public vecFonts_ As New PrivateFontCollection()

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base Dispose run even if components.Dispose throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
