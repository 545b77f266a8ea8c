''' <summary>
''' Signature for a solver that writes the answer into x, given a, b and their sizes.
''' </summary>
Public Delegate Sub Type_solveEqu(ByRef a As Double, ByRef b As Double, am As Integer, an As Integer, bn As Integer, ByRef x As Double)
