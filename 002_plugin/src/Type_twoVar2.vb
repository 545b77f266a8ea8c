''' <summary>
''' Signature for a function taking two Doubles and returning one Double.
''' </summary>
Public Delegate Function Type_twoVar2(x As Double, y As Double) As Double
