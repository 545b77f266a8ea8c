''' <summary>
''' One node of the expression tree that ClassSymInit builds.
''' </summary>
Public Class ClassSymValue
End Class
