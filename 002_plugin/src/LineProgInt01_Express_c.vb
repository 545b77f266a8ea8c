''' <summary>
''' Holds an expression with an id, constant b, a type byte, coefficients keyed by element, a
''' computed value and status flags.
''' </summary>
Public Class LineProgInt01_Express_c
    Public id As Integer
    Public b As Double
    Public [type] As Byte
    Public express As New Dictionary(Of LineProgInt01_Element_c, Double)
    Public expressValue As Double
    Public isOK As Boolean
    Public remove As Boolean = False
    Public Sub New(index As Integer)
        id = index
    End Sub
End Class
