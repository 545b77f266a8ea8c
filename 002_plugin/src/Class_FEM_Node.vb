''' <summary>
''' Stores one mesh node's index, coordinates and displacements, all in millimetres.
''' </summary>
Public Class Class_FEM_Node
    '节点编号
    Public NodeIndex As Integer
    'X,Y,Z方向坐标(毫米)
    Public x As Double, y As Double, z As Double
    'X,Y,Z方向位移(毫米)
    Public Ux As Double, Uy As Double, Uz As Double

End Class
