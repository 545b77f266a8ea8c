' Partial Windows Forms class holding the designer-side setup of the mesh form. It declares the
' Min/Max radio buttons and a slice tab with three x/y/z point text boxes, a name box, a list box
' and a button. It also holds private form state: node, slice, element and set arrays,
' variable-name arrays with their counts, and reflection handles.
Imports TalteVio
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FormMesh
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the designer controls so later code can use them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block runs base disposal even if disposing the container throws.
        Try
            ' The container is disposed only on explicit disposal, not when called from a
            ' finalizer.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents RadioButton_Min As RadioButton
    Friend WithEvents RadioButton_Max As RadioButton
    Friend WithEvents TabPage_Slice As TabPage
    Friend WithEvents Label18 As Label
    Friend WithEvents ListBox_Slice As ListBox
    Friend WithEvents TextBox_Slice_z3 As TextBox
    Friend WithEvents Label25 As Label
    Friend WithEvents TextBox_Slice_y3 As TextBox
    Friend WithEvents Label26 As Label
    Friend WithEvents TextBox_Slice_x3 As TextBox
    Friend WithEvents Label27 As Label
    Friend WithEvents TextBox_Slice_z2 As TextBox
    Friend WithEvents Label20 As Label
    Friend WithEvents TextBox_Slice_y2 As TextBox
    Friend WithEvents Label21 As Label
    Friend WithEvents TextBox_Slice_x2 As TextBox
    Friend WithEvents Label24 As Label
    Friend WithEvents TextBox_Slice_z1 As TextBox
    Friend WithEvents Label23 As Label
    Friend WithEvents TextBox_Slice_y1 As TextBox
    Friend WithEvents Label22 As Label
    Friend WithEvents TextBox_Slice_x1 As TextBox
    Friend WithEvents Label19 As Label
    Friend WithEvents TextBox_SliceName As TextBox
    Friend WithEvents Label28 As Label
    Friend WithEvents Button_Slice As Button

    ''' <summary>
    ''' Each array starts with one slot, index 0.
    ''' </summary>
    Private Matlab As Object, Node(0) As ClassNode, Slice(0) As ClassSlice, Element4(0) As ClassElement, Element6(0) As ClassElement, SetNode As ClassSet, SetAll4 As ClassSet, SetAll6 As ClassSet, SetPart(0) As ClassSet, NodeVarName(0) As String, Element4VarName(0) As String, Element6VarName(0) As String
    Private NodeVarN As Int16, Element4VarN As Int16, Element6VarN As Int16, Asm As Reflection.Assembly, ClassType As Type, Asm_Fun As Reflection.MethodInfo
    ''' <summary>
    ''' Holds four tab pages, indices 0 to 3.
    ''' </summary>
    Private TabPages(3) As TabPage
End Class
