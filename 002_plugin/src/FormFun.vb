' Declares a Windows Forms window: many WithEvents controls (check boxes, combo boxes, numeric
' up-down boxes, labels, a list view, buttons and two context menus), then private state fields
' that hold flags, counters, best-value records and data arrays. The constructor calls
' InitializeComponent before anything else. Dispose releases the components container before
' handing off to the base Form. Each state field starts at its type's default or as a one-element
' array, so it must be filled or resized before its contents mean anything. Px and Py use the
' Matrix type brought in by the mathLab.math import.
Imports mathLab.math

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormFun
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods attach to these controls' events with Handles clauses. If a field is
    ''' reassigned, VB detaches those handlers from the old control and attaches them to the new
    ''' one. Every field starts as Nothing until InitializeComponent assigns it.
    ''' </summary>
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Fun_2 As System.Windows.Forms.TabPage
    ''' <summary>
    ''' Each check box from here through CheckBox_Ln, plus those declared further down, is a
    ''' separate field rather than an element of a collection. Code that reads them all must name
    ''' each field individually.
    ''' </summary>
    Friend WithEvents CheckBox_x_3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_x_2_5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_x_1_5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_x_2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_x_0_5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_x As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_1_x_3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_1_x_2_5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_1_x_1_5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_1_x_2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_1_x_0_5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_1_x As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox1_ACot As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Acoth As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Cot As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Coth As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_ATan As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_ATanh As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Tan As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Tanh As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Acos As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Acosh As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Cos As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_cosh As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_ASin As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Asinh As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Sin As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Sinh As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Abs As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Sign As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Exp As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Ln As System.Windows.Forms.CheckBox
    Friend WithEvents Label111 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBox_MinX As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox_MaxX As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_ReDo_X As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_Min_X As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox_Max_X As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Button_Min As System.Windows.Forms.Button
    Friend WithEvents Button_Close As System.Windows.Forms.Button
    Friend WithEvents ListView_obj As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Button_Stop As System.Windows.Forms.Button
    Friend WithEvents Button_Run As System.Windows.Forms.Button
    Friend WithEvents Label_PiPeiN As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label_MinEror As System.Windows.Forms.Label
    Friend WithEvents Label_MinError As System.Windows.Forms.Label
    Friend WithEvents Label_Current_Error As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label_Var As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown_Down As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label_NN As System.Windows.Forms.Label
    Friend WithEvents Label_BestR2 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown_MethodN As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label_R2 As System.Windows.Forms.Label
    Friend WithEvents Label_N As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown_UP As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_x As System.Windows.Forms.ComboBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_y As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBox_Error As System.Windows.Forms.ComboBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_R2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents NumericUpDown_Fun_Sum As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents RichTextBox_Express As System.Windows.Forms.RichTextBox
    Friend WithEvents NumericUpDown_CloseN As System.Windows.Forms.NumericUpDown
    Friend WithEvents ComboBox_FitType As System.Windows.Forms.ComboBox
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    ''' <summary>
    ''' Identifiers written in Chinese characters are valid VB names and must be referenced exactly
    ''' as spelled.
    ''' </summary>
    Friend WithEvents 复制ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_Draw As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 保存ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 粘贴ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 剪切ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckBox_exp_x2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_x_Sigmoid As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_x_swish As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_x_Softsign As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_x_softplus As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_IsFormula As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Being Public, this field can be set from outside the form; it stays Nothing until something
    ''' assigns it.
    ''' </summary>
    Public ObjForm As FormNumber
    ''' <summary>
    ''' Both flags start False; class-level Dim fields are Private to the form.
    ''' </summary>
    Dim IsStop As Boolean = False
    Dim IsRun As Boolean = False
    ''' <summary>
    ''' Numeric fields here default to 0, and the constructor does not set them.
    ''' </summary>
    Dim BestR As Double
    Dim LimitR2 As Double
    Dim BestN As Integer
    Dim CurrentN As Integer

    ''' <summary>
    ''' VB array declarations give the upper bound, so FsINfo(0) holds one element at index 0, whose
    ''' value is Nothing.
    ''' </summary>
    Dim FsINfo(0) As String

    ''' <summary>
    ''' DataX is a 1-by-1 two-dimensional array, so GetLength(0) and GetLength(1) both return 1
    ''' until a ReDim changes it. ReDim Preserve may resize only its last dimension.
    ''' </summary>
    Dim DataX(0, 0) As Double
    Dim DataY(0) As Double
    Dim DataY2(0) As Double
    Dim DataA(0, 0) As Double
    Dim DataB(0) As Double
    Dim DataS(0) As Double
    ''' <summary>
    ''' Matrix comes from the mathLab.math import; both fields are Nothing until assigned.
    ''' </summary>
    Dim Px As Matrix
    Dim Py As Matrix

    ''' <summary>
    ''' An upper bound of 3 gives four Boolean slots, indices 0 through 3, all starting False.
    ''' </summary>
    Dim Sort3(3) As Boolean

    ''' <summary>
    ''' Like FsINfo, this holds a single slot at index 0 that starts as Nothing.
    ''' </summary>
    Dim TObjList(0) As ListViewItem
    ''' <summary>
    ''' Starts at -1, one below the lowest index of TObjList, whereas 0 would name its existing
    ''' first slot.
    ''' </summary>
    Dim TObJLiseIndex As Integer = -1
    Dim ShowNN As Integer
    Dim SelectN As Integer = 0
    Dim FunSum As Integer

    ''' <summary>
    ''' MinError starts at 0, not at a large value, and MinErrorIndex also starts at 0, which is a
    ''' valid array index.
    ''' </summary>
    Dim MinError As Double
    Dim LimitError As Double
    Dim MinErrorIndex As Integer

    ''' <summary>
    ''' These strings start as Nothing, not as empty strings, and bestVarN_ starts at 0.
    ''' </summary>
    Dim bestExpress_ As String
    Dim bestInfo_ As String
    Dim bestR2_ As String
    Dim bestVarN_ As Integer

    ''' <summary>
    ''' InitializeComponent must run first because every control field above is Nothing until then,
    ''' and touching one would raise a NullReferenceException.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes MyBase.Dispose run even if components.Dispose throws, so the
        ' base Form still releases its own resources.
        Try
            ' AndAlso short-circuits: when disposing is False, as on the finalizer path, the
            ' managed container is left alone, and a Nothing container is never dereferenced.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The disposing flag is passed through unchanged so the base Form makes the same
            ' managed-versus-unmanaged choice.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
