''' <summary>
''' Node starts with one slot (index 0); resize it to the element's node count before filling it.
''' </summary>
Public Class Class_FEM_Element
    '编号
    Public Index As Integer
    'Node { 节点对象}
    Public Node(0) As Class_FEM_Node
    '弹性模量，MPa
    Public Material_E As Double
    '泊松比
    Public Material_v As Double
    '应变X
    Public Strain_X As Double
    '应变Y
    Public Strain_Y As Double
    '应变Z
    Public Strain_Z As Double
    '剪应变XY
    Public Strain_XY As Double
    '剪应变YZ
    Public Strain_YZ As Double
    '剪应变ZX
    Public Strain_ZX As Double
    '第一主应变
    Public StrainMainFirst As Double
    '应力X
    Public Stress_X As Double
    '应力Y
    Public Stress_Y As Double
    '应力Z
    Public Stress_Z As Double
    '剪应力XY
    Public Stress_XY As Double
    '剪应力YZ
    Public Stress_YZ As Double
    '剪应力ZX
    Public Stress_ZX As Double
    '等效应力，第四强度理论
    Public StressMisses As Double
    '第一主应力
    Public StressMainFirst As Double
    '最大剪应力
    Public StressMaxShear As Double

End Class
