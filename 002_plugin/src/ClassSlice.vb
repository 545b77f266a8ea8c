''' <summary>
''' Plain record of four coefficients A to D plus indices, element type and name.
''' </summary>
Public Class ClassSlice
    Public A As Double
    Public B As Double
    Public C As Double
    Public D As Double
    Public Index(0) As Int32
    Public ElementType As Int16
    Public Name As String
End Class
