''' <summary>
''' Holds a nodal force F at node LoadNodeIndex along axis Type.
''' </summary>
Public Class Class_FEM_LoadForce
    '载荷所在的节点编号
    Public LoadNodeIndex As Integer
    '力F值
    Public F As Double
    'X,Y,Z方向的力
    Public Type As Short

End Class
