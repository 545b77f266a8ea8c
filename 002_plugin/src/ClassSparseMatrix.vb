''' <summary>
''' Holds a value at position i, j with an index and four links to other nodes of the same type.
''' </summary>
Public Class ClassSparseMatrix
    Public Value As Double
    Public i As Integer
    Public j As Integer
    Public Index As Integer
    Public Next_j As ClassSparseMatrix
    Public Next_i As ClassSparseMatrix
    Public Previous_i As ClassSparseMatrix
    Public Previous_j As ClassSparseMatrix
End Class
