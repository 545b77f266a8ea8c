''' <summary>
''' Entry object reporting a name and description, and opening a new FormNumber window on Open.
''' </summary>
Public Class plugin
    Public Function Name() As String
        Return "MathSword 10.1.0.0"
    End Function
    Public Function Description() As String
        Return "进行一些简单的计算.比如矩阵的+-*/特征值、数据作图等.By2017/07/12"
    End Function
    Public Sub Open()
        Dim f As New FormNumber
        f.Show()
    End Sub
End Class
