''' <summary>
''' 批量计算保存结构
''' </summary>
''' <remarks></remarks>
Public Class ClassResultData
    Public data2D(,) As Double = New Double(0, 0) {}
    Public ok As Boolean = False
End Class
