''' <summary>
''' 矩阵与数值运算: the helper object that FormNumber and the tool windows call as Run_Function.
''' </summary>
Public Class ClassMatrix
End Class
