''' <summary>
''' The special functions that ClassSymVar evaluates through Run_Function, on the MathLib functions.
''' </summary>
Partial Public Class ClassMatrix
    Public Function Erf(x As Double) As Double
        Return math_erf(x)
    End Function

    ''' <summary>
    ''' isFinite tells whether gamma(x) is a finite number (it is not at 0 and the negative integers).
    ''' </summary>
    Public Function Gamma(x As Double, ByRef isFinite As Boolean) As Double
        Dim y As Double = math_gamma(x)
        isFinite = Not (Double.IsNaN(y) OrElse Double.IsInfinity(y))
        Return y
    End Function

    Public Function Digamma(x As Double) As Double
        Return math_digamma(x)
    End Function
End Class
