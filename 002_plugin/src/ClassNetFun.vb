''' <summary>
''' Holds a named network function with its node number, LaTeX text and matching variable name and
''' value lists; CloneObject copies it for a given node with blank values.
''' </summary>
Public Class ClassNetFun
    Public name As String
    Public nodeNum As Integer
    Public varName As New List(Of String)
    Public varValue As New List(Of String)
    Public latexExpress As String

    Public Function CloneObject(n As Integer) As ClassNetFun
        '克隆
        Dim f As New ClassNetFun
        f.name = name
        f.nodeNum = n
        f.latexExpress = latexExpress
        For Each str As String In varName
            f.varName.Add(str)
            f.varValue.Add("")
        Next
        Return f
    End Function
End Class
