''' <summary>
''' Holds a prescribed displacement D at node LoadNodeIndex along axis Type.
''' </summary>
Public Class Class_FEM_Displacement
    '载荷所在的节点编号
    Public LoadNodeIndex As Integer
    '位移值
    Public D As Double
    'X,Y,Z方向位移
    Public Type As Short

End Class
