''' <summary>
''' Plain container for a weight matrix W and bias vector B.
''' </summary>
Public Class ClassANN2
    Public W(0, 0) As Double
    Public B(0) As Double
End Class
