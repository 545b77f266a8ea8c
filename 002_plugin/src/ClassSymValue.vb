''' <summary>
''' One node of the expression tree that ClassSymInit builds: the placeholder name "#n" that
''' stands for the group in the formula text, and the tree x built for it.
''' </summary>
<Serializable()> _
Public Class ClassSymValue
    Public name As String
    Public x As ClassSymVar
End Class
