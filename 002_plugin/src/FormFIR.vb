' Declares the controls and state of a filter-design form: text boxes, numeric inputs, a combo box
' and a rich text box grouped on one tab page per filter method, plus a FIR filter object, two
' plot lines and lookup dictionaries. mapFilter_ maps an integer key to a filter type and
' mapFilter2_ maps that type to its tab page, so a key can be resolved to the page to show.
' Construction builds the controls first, and disposal releases the component container before the
' base form.
Imports TalteVio

' ReSharper disable once CheckNamespace
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FormFIR
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handler methods attach to these controls through Handles clauses; this group
    ''' holds the EKF inputs a, b, h and q.
    ''' </summary>
    Friend WithEvents TextBox_EKF_q As TextBox
    Friend WithEvents Label35 As Label
    Friend WithEvents TextBox_EKF_h As TextBox
    Friend WithEvents Label34 As Label
    Friend WithEvents TextBox_EKF_b As TextBox
    Friend WithEvents Label33 As Label
    Friend WithEvents TextBox_EKF_a As TextBox
    Friend WithEvents Label32 As Label
    ''' <summary>
    ''' The Savitzky-Golay page pairs a free-text parameter a with two bounded numeric inputs m and
    ''' n.
    ''' </summary>
    Friend WithEvents TabPage_SavitzkyGolayFilter As TabPage
    Friend WithEvents TextBox_SGFilter_a As TextBox
    Friend WithEvents Label37 As Label
    Friend WithEvents NumericUpDown_SGFilter_m As NumericUpDown
    Friend WithEvents Label38 As Label
    Friend WithEvents NumericUpDown_SGFilter_n As NumericUpDown
    Friend WithEvents Label39 As Label
    Friend WithEvents TabPage_WhittakerFilter As TabPage
    Friend WithEvents TextBox_Whittaker_r As TextBox
    Friend WithEvents Label40 As Label
    Friend WithEvents TabPage_RadialFun As TabPage
    Friend WithEvents TextBox_RadialFun_a As TextBox
    Friend WithEvents Label41 As Label
    Friend WithEvents NumericUpDown_RadialFun_halfWSize As NumericUpDown
    Friend WithEvents Label42 As Label
    Friend WithEvents ComboBox_RadialFun_type As ComboBox
    Friend WithEvents Label43 As Label
    Friend WithEvents TabPage_ConvFilter As TabPage
    Friend WithEvents Label44 As Label
    Friend WithEvents RichTextBox_Conv As RichTextBox

    ''' <summary>
    ''' 使用的主界面
    ''' </summary>
    Public vMain As FormNumber

    ''' <summary>
    ''' 设计的FIR滤波器
    ''' </summary>
    Private vFIR_ As New ClassFIR

    ''' <summary>
    ''' 绘图的线条1： 滤波后的数据
    ''' </summary>
    Private vLine1_ As New ClassLine

    ''' <summary>
    ''' 绘图的线条2：原始的数据
    ''' </summary>
    Private vLine2_ As New ClassLine


    Private vLoad_ As Boolean = True

    '窗口参数是否设置了，只有设置过才计算此值，否则有的窗口的参数正好除以零，导致计算出错
    Private vIsSet_ As Boolean = False
    Private vIsDraw_ As Boolean = False

    Private vIsUpdate_ As Boolean = False

    ''' <summary>
    ''' 保存FIR窗口的参数，首先通过字符串的字典，保存原来的字符串，等显示时再转换成double类型
    ''' </summary>
    Private mapWinParam_ As New Dictionary(Of ModuleFun2.FirWindowFunType_E, Dictionary(Of Integer, String))

    Private vVar_ As String = ""

    Private vPlotDist_ As Double = 0

    Private vMethodIsFir_ As Boolean = True

    ''' <summary>
    ''' 保存滤波器的类
    ''' </summary>
    Private mapFilter_ As New Dictionary(Of Integer, FilterType_E)

    ''' <summary>
    ''' 将滤波器方法与TabPage窗体进行映射，便于调用时仅显示一部分，其它部分使用滚动条进行调整
    ''' </summary>
    Private mapFilter2_ As New Dictionary(Of FilterType_E, TabPage)


    Private vOder_ As Integer = 64

    ''' <summary>
    ''' Controls are created here, so no control field should be used before this call finishes.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Only an explicit Dispose call (disposing True) releases the container, and only when
            ' it exists.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Finally makes the base form dispose even if releasing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
