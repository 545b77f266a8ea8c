' ClassElement holds an element's nodes, internal parameters, index and connected elements.
' ClassElement_c is one cell of a sparse table, linked to the next cell in its row and column.
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports System.Drawing.Imaging


Imports Microsoft
Public Class ClassElement
    '每种单元由一个结点数组构成，记录该单元使用了结点的全局id
    '一组数，长度由单元与结点的数量决定
    Public Node(0) As ClassNode
    '一组数，放单元的内部参数
    Public Value(0) As Double
    '当是一个总体单元中的一部分时，用于记录编号
    Public Index As Integer
    Public Connection_Element(0) As ClassElement
End Class


Public Class ClassElement_c
    '节点存在二维压缩表中
    Public index As Integer
    Public rowIndex As Integer
    Public colIndex As Integer
    Public value As Double
    ''' <summary>
    ''' Both links are Nothing at the end of a row or column chain.
    ''' </summary>
    Public rowNextElement As ClassElement_c
    Public colNextElement As ClassElement_c
    Sub New()
        index = 0
        rowIndex = 0
        colIndex = 0
        value = 0
        rowNextElement = Nothing
        colNextElement = Nothing
    End Sub
End Class
