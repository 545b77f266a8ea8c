''' <summary>
''' Pairs seven Double fields named after base physical quantities with a value array and three form
''' controls; it has no logic.
''' </summary>
Public Class ClassDimensionlessForm
    Public Length As Double
    Public Time As Double
    Public Temperature As Double
    Public Weight As Double
    Public Electric As Double
    Public Mol As Double
    Public LightIntensity As Double
    Public Value(0) As Double
    Public TextBox As TextBox
    Public Label As Label
    Public Combox As ComboBox
End Class
