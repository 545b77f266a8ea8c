''' <summary>
''' Holds an integer array that starts with one zero element, next to a separate count.
''' </summary>
Public Class ClassSparseSize
    Public Obj() As Integer = {New Integer}
    Public Count As Integer

End Class
