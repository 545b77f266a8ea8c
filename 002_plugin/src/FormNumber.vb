Imports System.Text.RegularExpressions
''' <summary>
''' 主窗体
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ToolStripMenuItem14 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem15 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem16 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem17 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem20 As ToolStripMenuItem

    ''' <summary>
    ''' "(0)" gives a one-element array whose only slot, index 0, starts as Nothing; it is not
    ''' empty, so Length is 1 before any ReDim.
    ''' </summary>
    Dim APIVar(0) As ClassAPIFun

    ''' <summary>
    ''' 矩阵函数显示提示
    ''' </summary>
    Public keyTipMatrix_ As New ClassKeyTip
    ''' <summary>
    ''' 复数函数显示提示
    ''' </summary>
    Public keyTipPlural_ As New ClassKeyTip
    ''' <summary>
    ''' Vb函数显示提示
    ''' </summary>
    Public keyTipVB_ As New ClassKeyTip

    ''' <summary>
    '''  当输入函数时显示提示（显示自定义函数的注释)
    ''' </summary>
    Public IsShowNote As Boolean = True

    Private IsNoteOK As Boolean = True

    ''' <summary>
    ''' Case-insensitive; matches the name of the innermost call that is still open at the end of
    ''' the text, or that the very last character closes. In "a+cos(2" or "a+cos(2)" it matches
    ''' "cos". In "f(g(x" it matches only "g", because the lookahead allows no parenthesis between
    ''' the name's "(" and the end.
    ''' </summary>
    Public RegNote As New Regex("(?i)\b[a-z][a-z\d_]*(?=\([^)\(]*(\)$|$))")
    ''' <summary>
    ''' Case-insensitive; matches a brace pair holding text with no "&lt;", then one "&lt;...&gt;"
    ''' tag closed right before "}". "{abc&lt;x1&gt;}" matches whole. "{a&lt;b&gt;c}" does not,
    ''' since "&gt;" must be followed directly by "}".
    ''' </summary>
    Public RegNoteClc As New Regex("(?i)\{[^<]*<[^>]+>}")

    Public DirectoryNoteMatrix As String
    Public DirectoryNotePlural As String
    Public IsUseCov As Boolean

    ''' <summary>
    ''' 临时文件数目
    ''' </summary>
    Public TempFileNumber As Integer = 128

    ''' <summary>
    ''' 定义最大跨行号,默认显示文本框0.7行
    ''' </summary>
    Public ArrowTop As Integer = 40

    ''' <summary>
    ''' 高亮函数颜色  输入/选中多个变量自动高亮该函数
    ''' </summary>
    Public HighlightF As Color = Color.DarkRed

    ''' <summary>
    ''' 高亮变量颜色  选中多个变量自动高亮该变量
    ''' </summary>
    Public HighlightC As Color = Color.Red

    ''' <summary>
    ''' 高亮备注颜色  选中注释的函数，变量高亮颜色  默认深绿色
    ''' </summary>
    Public HighlightN As Color = Color.DarkGreen

    ''' <summary>
    ''' 是否高亮函数  默认开启
    ''' </summary>
    Public IsHighlightF As Boolean = True

    ''' <summary>
    ''' 保存运行历史记录
    ''' </summary>
    Public History As String

    ''' <summary>
    ''' 保存运行历史记录（仅保存复数矩阵函数变量)
    ''' </summary>
    Public HistoryPlural As String

    ''' <summary>
    ''' 检测是否运行多行注释
    ''' </summary>
    Private IsRunMulComment As Boolean

    ''' <summary>
    ''' 定时器
    ''' </summary>
    Public CloseTimer As Timer

    ''' <summary>
    ''' 定时器时间间隔
    ''' </summary>
    Public CloseTimeLength As Long

    ''' <summary>
    ''' 数组的正则匹配规则
    ''' </summary>
    Public vbReg_ As Regex

    ''' <summary>
    ''' 数组的正则匹配规则
    ''' </summary>
    Private Reg_Arry As New Regex("""[^""]*""|(?<=,)[<>=]+(?=,)|(?<=^|,)[a-z\d\._-]*")

    ''' <summary>
    ''' 不显示提示对话框信息
    ''' </summary>
    Public NoShow As Boolean = False

    ''' <summary>
    ''' 更新了自定义变量，自定义函数，需要重新加载
    ''' </summary>
    Public updateVar As Boolean = False

    ''' <summary>
    ''' 保存程序目录
    ''' </summary>
    Public ApplicationDirectoryName As String

    ''' <summary>
    ''' 自定义数据的目录
    ''' </summary>
    Private saveDataDir_ As String = ""

    ''' <summary>
    ''' 快捷键是否运行
    ''' </summary>
    Private hostKeyIsRun_ As Boolean = False

    ''' <summary>
    ''' 自定义的快捷键
    ''' </summary>
    Private hostKey_ As New Dictionary(Of Integer, KeyValuePair(Of Keys, KeyValuePair(Of Integer, String)))

    ''' <summary>
    ''' 输入中文
    ''' </summary>
    Public imeModeC As Boolean = False

    ''' <summary>
    ''' 统计信息
    ''' </summary>
    Private vStatistics_ As New ClassStatistics

    ''' <summary>
    ''' 复数默认值
    ''' </summary>
    Public PluralZero As Double = 1.0000000000000001E-16

    ''' <summary>
    ''' 矩阵默认值
    ''' </summary>
    Public MatrixZero As Double = 1.0000000000000001E-16

    Public PluralZeroIsOpen As Boolean = False
    Public MatrixZeroIsOpen As Boolean = False

    ''' <summary>
    ''' 保存定时关闭的时间
    ''' </summary>
    Public CloseTime As String = "0:0:0"

    ''' <summary>
    ''' 是否显示传递常数值
    ''' </summary>
    Public IsDispConstant As Boolean = True

    ''' <summary>
    ''' 保存代码文件的目录
    ''' </summary>
    Private CodePath As String

    ''' <summary>
    ''' 保存定义的实变量
    ''' </summary>
    Public ObjVar_ As New ArrayList
#Region "chishi"

    ''' <summary>
    ''' Same one-slot shape as APIVar: Math1 holds a single Nothing element until it is resized.
    ''' </summary>
    Public Math1(0) As Matrix

    ''' <summary>
    ''' 符号运算中存储变量 
    ''' 记录创建的符号变量(变量名，值)
    ''' </summary>
    Public SymValue_ As New ArrayList

    ''' <summary>
    ''' 执行结果
    ''' </summary>
    Public Ans As String = "0"

    ''' <summary>
    ''' 矩阵运算数据
    ''' </summary>
    Public PluralRunData(0) As Plural

#End Region
    ''' <summary>
    ''' 保存函数的数据
    ''' </summary>
    Public Run_Function As New ClassMatrix

    ''' <summary>
    ''' 要显示文本的字符长度
    ''' </summary>
    Dim PopLength As Integer
    ''' <summary>
    ''' 要显示文本的开始字符
    ''' </summary>
    Dim PopStart As Integer

    Public PopIsTrue As Boolean = False

    ''' <summary>
    ''' 存储自由变量
    ''' </summary>
    Private freeVar_ As String = ""

    ''' <summary>
    ''' 存储命令语句
    ''' </summary>
    Dim CommandLine As New List(Of String)
    ''' <summary>
    ''' Starts at -1, below the first valid index of CommandLine, which is empty when the form is
    ''' built; indexing with it unchanged throws ArgumentOutOfRangeException.
    ''' </summary>
    Public CommandLine_Row As Integer = -1

#Region "Integral积分更改"
    ''' <summary>
    ''' 识别Integral与对应的反引号
    ''' </summary>
    Public Reg_Integral_0 As New Regex("integral*\((?>[^\(\)]+|\((?<Open>)|\)(?<-Open>))*(?(Open)(?!))\)")

    ''' <summary>
    ''' 识别Integral,通过，分割函数，变量名，自定义的算法
    ''' </summary>
    Private Reg_Integral_2 As New Regex("(^|(?<=,))([a-z0-9,+\-*/_\.\^\\]|(?<open>\()|(?<close-open>\)))+?(?(open)(?!))((?=,)|$)")

    ''' <summary>
    ''' 识别Integral
    ''' </summary>
    Private Reg_Integral_4 As New Regex("[a-z\d_]+\(|\b[\d][\.\d]*\b|\bx\b")

    ''' <summary>
    ''' 识别Integral
    ''' </summary>
    Private Reg_Integral_8 As New Regex("[,\+\-\*\/\\\^\(\)]+")
    ''' <summary>
    ''' Starts as Nothing, not "", unlike Ans, which starts as "0"; string checks on this and
    ''' IntegralCodeReturn must allow for Nothing.
    ''' </summary>
    Public IntegralCode As String


    Public IntegralCodeReturn As String
    ''' <summary>
    ''' Short caps at 32767; with VB's default overflow checking, counting past it throws
    ''' OverflowException instead of wrapping.
    ''' </summary>
    Public IntergalIndex As Short
#End Region

    ''' <summary>
    ''' 是否运行exe,默认false
    ''' </summary>
    Private isRunExe_ As Boolean = False

    ''' <summary>
    ''' 识别是表达式
    ''' </summary>
    Private Reg_IsExpress As New Regex("(?!-inf\b)([\*\/\\%\^]|[\da-df-z)](\+|-)|(\+|-)[a-z\(]|\=-|[a-z_]e(\+|-))")

    ''' <summary>
    ''' 函数列表
    ''' </summary>
    Public Names(0) As String

    ''' <summary>
    ''' 是否初始化
    ''' </summary>
    Private isInit_ As Boolean = False

    ''' <summary>
    ''' 所有输出的信息
    ''' </summary>
    Private m_Str As New ArrayList

    ''' <summary>
    ''' Declared without New, so this and the two patterns below stay Nothing until assigned;
    ''' calling a method on them earlier throws NullReferenceException.
    ''' </summary>
    Private Reg_Judge_IsOK As Regex

#Region "if循环语句"
    Private Reg_IfLoop As Regex
    Private Reg_Judge As Regex
    ''' <summary>
    ''' Matches each maximal run of digits: in "if12then3" it yields "12" and "3".
    ''' </summary>
    Private Reg_IfLoopNumber As New Regex("\d+")
#End Region


    Private SymSumCode As String

    Private SymSumIndex As Integer

    ''' <summary>
    ''' Matches a whole sum( or mul( call in any letter case, with its parentheses balanced by the
    ''' Open group. In "2*Sum(i,(1+i))+1" it takes "Sum(i,(1+i))". The final (?(Open)(?!)) rejects a
    ''' match that leaves a "(" unclosed, so "sum(i,(1" gives no match.
    ''' </summary>
    Private RegSymSum As New Regex("(?i)\b(sum|mul)\((?>[^\(\)]+|\((?<Open>)|\)(?<-Open>))*(?(Open)(?!))\)")

    Private playStop As Boolean

    ''' <summary>
    ''' Field initializers in this class run before this body, so the Regex objects, ClassKeyTip
    ''' instances and defaults above already exist when InitializeComponent builds the controls and
    ''' hooks up their Handles methods.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base Form release its window handle and child controls even if
        ' components.Dispose throws.
        Try
            ' disposing is False when reached from the finalizer, and then the managed components
            ' are left alone. components stays Nothing if the designer added no component that
            ' needs it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
