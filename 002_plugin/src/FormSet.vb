Imports System.ComponentModel

''' <summary>
''' 选项设置: the main window's options (input tips, highlighting, output of constants, zero
''' thresholds, temporary files) in a property grid; changes apply to the main window at once.
''' </summary>
Public Class FormSet
    Inherits Form

    Private ReadOnly grid_ As New PropertyGrid With {.Dock = DockStyle.Fill, .ToolbarVisible = False, .HelpVisible = True}

    Public Sub New()
        Text = "选项设置"
        Width = 460
        Height = 420
        StartPosition = FormStartPosition.CenterParent
        Controls.Add(grid_)
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        Dim f As FormNumber = ModuleExportFun.GetObjForm()
        If f Is Nothing Then f = My.Forms.FormNumber
        grid_.SelectedObject = New Options(f)
    End Sub

    ''' <summary>The editable options, read from and written straight to the main window.</summary>
    Private Class Options
        Private ReadOnly f_ As FormNumber

        Public Sub New(f As FormNumber)
            f_ = f
        End Sub

        <Category("输入"), DisplayName("显示函数提示"), Description("输入函数时显示其说明")>
        Public Property ShowNote As Boolean
            Get
                Return f_.IsShowNote
            End Get
            Set(value As Boolean)
                f_.IsShowNote = value
            End Set
        End Property

        <Category("输入"), DisplayName("高亮函数"), Description("输入或选中时高亮函数名")>
        Public Property Highlight As Boolean
            Get
                Return f_.IsHighlightF
            End Get
            Set(value As Boolean)
                f_.IsHighlightF = value
            End Set
        End Property

        <Category("输入"), DisplayName("函数颜色")>
        Public Property FunctionColor As Color
            Get
                Return f_.HighlightF
            End Get
            Set(value As Color)
                f_.HighlightF = value
            End Set
        End Property

        <Category("输入"), DisplayName("变量颜色")>
        Public Property VariableColor As Color
            Get
                Return f_.HighlightC
            End Get
            Set(value As Color)
                f_.HighlightC = value
            End Set
        End Property

        <Category("输入"), DisplayName("注释颜色")>
        Public Property NoteColor As Color
            Get
                Return f_.HighlightN
            End Get
            Set(value As Color)
                f_.HighlightN = value
            End Set
        End Property

        <Category("输出"), DisplayName("显示结果"), Description("命令的结果显示在命令窗口(以;结尾的命令不显示)")>
        Public Property ShowResults As Boolean
            Get
                Return f_.IsDispConstant
            End Get
            Set(value As Boolean)
                f_.IsDispConstant = value
            End Set
        End Property

        <Category("输出"), DisplayName("矩阵零值开启"), Description("绝对值小于矩阵零值的元素显示为0")>
        Public Property MatrixZeroOn As Boolean
            Get
                Return f_.MatrixZeroIsOpen
            End Get
            Set(value As Boolean)
                f_.MatrixZeroIsOpen = value
            End Set
        End Property

        <Category("输出"), DisplayName("矩阵零值")>
        Public Property MatrixZero As Double
            Get
                Return f_.MatrixZero
            End Get
            Set(value As Double)
                f_.MatrixZero = Math.Abs(value)
            End Set
        End Property

        <Category("输出"), DisplayName("复数零值开启"), Description("绝对值小于复数零值的结果显示为0")>
        Public Property PluralZeroOn As Boolean
            Get
                Return f_.PluralZeroIsOpen
            End Get
            Set(value As Boolean)
                f_.PluralZeroIsOpen = value
            End Set
        End Property

        <Category("输出"), DisplayName("复数零值")>
        Public Property PluralZero As Double
            Get
                Return f_.PluralZero
            End Get
            Set(value As Double)
                f_.PluralZero = Math.Abs(value)
            End Set
        End Property

        <Category("文件"), DisplayName("临时文件数目"), Description("临时文件夹中的文件达到此数目时清空(0为不清空)")>
        Public Property TempFiles As Integer
            Get
                Return f_.TempFileNumber
            End Get
            Set(value As Integer)
                f_.TempFileNumber = Math.Max(0, value)
            End Set
        End Property
    End Class
End Class
