' Holds the state of a Windows form: run flags, parameter arrays, reflection handles for methods
' called with boxed argument arrays, and kernel32 imports for loading a native library and finding
' its functions. The constructor builds the controls; Dispose releases the component container
' before the base form.
Imports System.Runtime.InteropServices
Imports MathSword.MathML

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormGAnlinfit
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ComboBox_CostFun As ComboBox

    ''' <summary>
    ''' 标记是否为来自父窗体的调用，True为调用，False为直接进入
    ''' </summary>
    Public IsCall As Boolean = False

    Private IsRun As Boolean = False
    Private SolveType As Int16 = 0
    Private PMath As Matrix
    ''' <summary>
    ''' Each array starts with one element (upper bound 0) until it is resized.
    ''' </summary>
    Private A0(0) As Double, A_Max(0) As Double, A_Min(0) As Double

    Private Error_ As Double

    Private LoopSum As Integer

    Private LoopSum2 As Integer

    Private Nbird As Integer

    Private MMax As Integer

    Private IsData As Boolean = False

    Private Asm As Reflection.Assembly
    Private ClassType As Type
    Private Asm_Fun As System.Reflection.MethodInfo

    Private Asm_Diff As Reflection.MethodInfo

    Private Asm_CostFun As Reflection.MethodInfo

    Private Asm_Cost_DFun As Reflection.MethodInfo

    ''' <summary>
    ''' The four Object arrays have upper bounds 2, 3, 1 and 2, which gives three, four, two and
    ''' three slots.
    ''' </summary>
    Private Asm_Paramter(2) As Object

    Private Asm_DiffParamters(3) As Object

    Private Asm_Equation(1) As Object

    Private Asm_CostParamters(2) As Object

    Private IsMathSolve As Byte = 0
    Private JackM, VarNumber As Integer


    ''' <summary>
    ''' LoadLibraryA takes an ANSI path and returns zero on failure, and GetProcAddress also returns
    ''' zero when the name is not found.
    ''' </summary>
    Public Declare Function LoadLibrary Lib "kernel32" Alias _
"LoadLibraryA" (ByVal PathName As String) As IntPtr      'API函数，装入DLL并返回该句柄

    Public Declare Function FreeLibrary Lib "kernel32" (ByVal h As IntPtr) As Boolean
    'API函数，卸载所装入的DLL

    Public Declare Function GetProcAddress Lib "kernel32" (ByVal h As IntPtr, ByVal MethodName As String) As IntPtr
    'API函数，返回指定函数地址

    Dim Dll_h, Dll_Modle As IntPtr

    Dim penalty As Double

    Private DllFun, DLLFun2 As [Delegate]
    'DLL类型的委托函数，声明用于Invoke

    Dim Dll_IsFun2 As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This call is in Finally so the base form is disposed even if disposing the
            ' components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
