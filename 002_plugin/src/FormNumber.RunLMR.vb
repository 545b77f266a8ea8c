' Evaluates complex-valued functions whose names start with l, m or r over a batch of sample
' points, using three dispatchers with one shared calling convention. Each receives the function
' name in comment (matched against lowercase literals) and the argument count as arry.Length.
' Inputs are read from ValueData(argument, point, part), where part 0 is the real component and
' part 1 the imaginary one, and results go to K(point, part) for points 0 through m inclusive. A
' Select Case picks the function, the argument count picks a variant in which omitted arguments
' take fixed defaults, and a loop unpacks each point into the scratch values z1 to z4 and stores
' the z0 result. An unknown name or an unsupported count is reported through DispContant and
' returns False before K is touched.
Imports System.Math

Partial Public Class FormNumber
    Inherits Form

#Region "Run"
    ''' <summary>
    ''' Handles log, ln, lg, log10, lngamma, logcosine, logsine, laguerrel, lambertw, li and
    ''' logintegral. ValueData must have at least arry.Length argument slices and m+1 points, and K
    ''' must have m+1 rows and two columns.
    ''' </summary>
    Private Function Run_l(ByRef z1 As Plural, ByRef z2 As Plural, ByRef z3 As Plural, ByRef z4 As Plural, ByRef z0 As Plural, ByRef m As Integer, ByRef K(,) As Double, ByRef ValueData(,,) As Double, ByRef arry() As String, ByRef comment As String) As Boolean

        Select Case comment
            Case "log", "ln"
                ' arry is only consulted for its length, which is the number of supplied
                ' arguments; its strings are never read in these dispatchers.
                If arry.Length = 1 Then
                    ' The bound m is inclusive, so m = 9 evaluates ten points, j = 0 to 9.
                    For j = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        ' z0 is overwritten on every pass, and because it is ByRef the caller is
                        ' left holding the last point's result.
                        z0 = z0.PluralLog(z1)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next
                Else
                    DispContant(comment & "只接收1个参数", False)
                    Return False
                End If
            Case "lg", "log10"
                If arry.Length = 1 Then
                    For j = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z0 = z0.PluralLog(z1)
                        ' 2.30258509299405 is ln 10, so dividing the natural log by it gives the
                        ' base-10 log; for example, z1 = 100 gives about 4.60517 / 2.30259 = 2.
                        z0 /= 2.30258509299405
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next
                Else
                    DispContant(comment & "只接收1个参数", False)
                    Return False
                End If
            Case "lngamma"
                If arry.Length = 1 Then
                    For j = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        ' Same single-argument pattern as log, using the PluralGammln result.
                        z0 = z0.PluralGammln(z1)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next
                Else
                    DispContant("LnGamma只接收1个参数", False)
                    Return False
                End If
            Case "logcosine"
                If arry.Length = 1 Then
                    For j = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        ' With one argument, Nothing is passed in place of the optional second
                        ' value.
                        z0 = z0.PluralLogSine(z1, Nothing)
                        ' logcosine uses the same PluralLogSine call as logsine, including its
                        ' one- and two-argument forms, and then halves the result.
                        z0 /= 2
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next
                ElseIf arry.Length = 2 Then
                    For j = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        z0 = z0.PluralLogSine(z1, z2)
                        z0 /= 2
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next
                Else
                    DispContant("LogCosine只接收1-2个参数", False)
                    Return False
                End If
            Case "logsine"
                If arry.Length = 1 Then
                    For j = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        ' With one argument, Nothing is passed in place of the optional second
                        ' value, as in logcosine.
                        z0 = z0.PluralLogSine(z1, Nothing)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next
                ElseIf arry.Length = 2 Then
                    For j = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        z0 = z0.PluralLogSine(z1, z2)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next
                Else
                    DispContant("LogSine只接收1-2个参数", False)
                    Return False
                End If
            Case "laguerrel"
                If arry.Length = 3 Then
                    For j = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        z3.Real = ValueData(2, j, 0)
                        z3.Imag = ValueData(2, j, 1)
                        ' Three arguments pass Nothing as the fourth; the four-argument branch
                        ' below passes all of them.
                        z0 = z0.PluralLaguerreL(z1, z2, z3, Nothing)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next
                ElseIf arry.Length = 4 Then
                    For j = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        z3.Real = ValueData(2, j, 0)
                        z3.Imag = ValueData(2, j, 1)
                        z4.Real = ValueData(3, j, 0)
                        z4.Imag = ValueData(3, j, 1)
                        z0 = z0.PluralLaguerreL(z1, z2, z3, z4)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next
                Else
                    DispContant("LaguerreL只接收3-4个参数", False)
                    Return False
                End If
            Case "lambertw"
                If arry.Length = 1 Then
                    For j = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z0 = z0.PluralLambertW(z1)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next
                Else
                    DispContant("LambertW只接收1个参数", False)
                    Return False
                End If
            Case "li", "logintegral"
                If arry.Length = 1 Then
                    For j = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        ' li and logintegral are aliases for the same single-argument computation.
                        z0 = z0.PluralLogarithmicIntegral(z1)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next
                Else
                    DispContant("LogIntegral/Li只接收1个参数", False)
                    Return False
                End If
            Case Else
                ' Reached for any name in this dispatcher's range that has no case here; the same
                ' message is used in Run_m and Run_r.
                DispContant("无法识别的函数:" & comment, False)
                Return False
        End Select
        ' Only reached after a matched case has filled all m+1 rows of K.
        Return True
    End Function
    ''' <summary>
    ''' Handles mul, mullog, mittagleffler, meanarithmeticgeometric and meangeometryharmonic, with
    ''' the same parameter layout and return contract as Run_l.
    ''' </summary>
    Private Function Run_m(ByRef z1 As Plural, ByRef z2 As Plural, ByRef z3 As Plural, ByRef z4 As Plural, ByRef z0 As Plural, ByRef m As Integer, ByRef K(,) As Double, ByRef ValueData(,,) As Double, ByRef arry() As String, ByRef comment As String) As Boolean

        Select Case comment
            Case "mul"
                If arry.Length = 2 Then
                    For j = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        ' Uses the Plural * operator directly, so unlike the other cases the
                        ' result does not come from a method called on z0.
                        z0 = z1 * z2
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next
                Else
                    DispContant("Mul只接收2个参数", False)
                    Return False
                End If
            Case "mullog"
                If arry.Length = 1 Then
                    For j = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        ' With only the value supplied, PluralMulLog gets the fixed defaults 1000
                        ' and 1.0E-10.
                        z0 = z0.PluralMulLog(z1, 1000, 1.0E-10)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next
                ElseIf arry.Length = 2 Then
                    For j = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        ' The second argument replaces the 1.0E-10 default. Only its real part is
                        ' used, and it is passed as is, without Abs.
                        z0 = z0.PluralMulLog(z1, 1000, ValueData(1, j, 0))
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next
                ElseIf arry.Length = 3 Then
                    For j = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        ' The third argument replaces the 1000 default after Abs and CInt; for
                        ' example, -7.6 becomes 8. CInt rounds halves to even, so 2.5 becomes 2.
                        ' The second argument still goes into the last parameter.
                        z0 = z0.PluralMulLog(z1, CInt(Abs(ValueData(2, j, 0))), ValueData(1, j, 0))
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next
                Else
                    DispContant("MulLog只接收1-3个参数", False)
                    Return False
                End If
            Case "mittagleffler"
                If arry.Length = 3 Then
                    For j = 0 To m
                        ' Only the third argument is read as a complex value; the first two
                        ' contribute their real parts alone.
                        z1.Real = ValueData(2, j, 0)
                        z1.Imag = ValueData(2, j, 1)
                        ' The final 16 is fixed and cannot be changed from the argument list.
                        z0 = Run_Function.MittagLeffler(ValueData(0, j, 0), ValueData(1, j, 0), z1, 16)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next
                Else
                    DispContant("MittagLeffler只接收3个参数", False)
                    Return False
                End If
            Case "meanarithmeticgeometric"
                If arry.Length = 2 Then
                    For j = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        ' With two arguments, the defaults 1000 and 1.0E-16 are used.
                        z0 = z0.PluralArithmeticGeometricMean(z1, z2, 1000, 1.0E-16)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next
                ElseIf arry.Length = 3 Then
                    For j = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        ' A third argument replaces the 1.0E-16 default with its absolute real
                        ' part, so -1E-8 and 1E-8 behave alike.
                        z0 = z0.PluralArithmeticGeometricMean(z1, z2, 1000, Abs(ValueData(2, j, 0)))
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next
                ElseIf arry.Length = 4 Then
                    For j = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        ' The argument positions cross over here: the fourth argument, made
                        ' non-negative and converted with CInt, fills the third parameter, and the
                        ' third argument fills the fourth. For example, inputs (a, b, 1E-12, 50)
                        ' call the method with (a, b, 50, 1E-12).
                        z0 = z0.PluralArithmeticGeometricMean(z1, z2, CInt(Abs(ValueData(3, j, 0))), Abs(ValueData(2, j, 0)))
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next
                Else
                    DispContant("MeanArithmeticGeometric只接收2-4个参数", False)
                    Return False
                End If
            Case "meangeometryharmonic"
                If arry.Length = 2 Then
                    For j = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        ' Same defaults and argument mapping as meanarithmeticgeometric, applied
                        ' to PluralGeometryHarmonicMean.
                        z0 = z0.PluralGeometryHarmonicMean(z1, z2, 1000, 1.0E-16)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next
                ElseIf arry.Length = 3 Then
                    For j = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        z0 = z0.PluralGeometryHarmonicMean(z1, z2, 1000, Abs(ValueData(2, j, 0)))
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next
                ElseIf arry.Length = 4 Then
                    For j = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        z0 = z0.PluralGeometryHarmonicMean(z1, z2, CInt(Abs(ValueData(3, j, 0))), Abs(ValueData(2, j, 0)))
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next
                Else
                    DispContant("MeanGeometryHarmonic只接收2-4个参数", False)
                    Return False
                End If
            Case Else
                DispContant("无法识别的函数:" & comment, False)
                Return False
        End Select
        Return True
    End Function
    ''' <summary>
    ''' Handles real, riemannsiegeltheta, riemannzeta, round and round2, with the same parameter
    ''' layout and return contract as Run_l.
    ''' </summary>
    Private Function Run_r(ByRef z1 As Plural, ByRef z2 As Plural, ByRef z3 As Plural, ByRef z4 As Plural, ByRef z0 As Plural, ByRef m As Integer, ByRef K(,) As Double, ByRef ValueData(,,) As Double, ByRef arry() As String, ByRef comment As String) As Boolean

        Select Case comment
            Case "real"
                If arry.Length = 1 Then
                    For j = 0 To m
                        ' Only column 0 is written, so K(j, 1) keeps whatever the caller left in
                        ' it.
                        K(j, 0) = ValueData(0, j, 0)
                    Next
                Else
                    DispContant("Real只接收1个参数", False)
                    Return False
                End If
            Case "riemannsiegeltheta"
                If arry.Length = 1 Then
                    For j = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z0 = z0.PluralRiemannSiegelTheta(z1)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next
                Else
                    DispContant("RiemannSiegelTheta只接收1个参数", False)
                    Return False
                End If
            Case "riemannzeta"
                If arry.Length = 1 Then
                    For j = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        ' riemannzeta is computed by PluralZeta on each point.
                        z0 = z0.PluralZeta(z1)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next
                Else
                    DispContant("RiemannZeta只接收1个参数", False)
                    Return False
                End If
            Case "round"
                If arry.Length = 1 Then
                    For j = 0 To m
                        ' Math.Round with no mode rounds halves to the nearest even value, applied
                        ' to each part separately: 2.5 becomes 2, 3.5 becomes 4 and -2.5 becomes
                        ' -2.
                        K(j, 0) = Round(ValueData(0, j, 0))
                        K(j, 1) = Round(ValueData(0, j, 1))
                    Next
                Else
                    DispContant("Round只接收1个参数", False)
                    Return False
                End If
            Case "round2"
                If arry.Length = 1 Then
                    For j = 0 To m
                        K(j, 0) = Round(ValueData(0, j, 0))
                        K(j, 1) = Round(ValueData(0, j, 1))
                        ' The correction bumps a value up whenever it was at least half above the
                        ' rounded result, so halves move toward positive infinity. For example,
                        ' 2.5 becomes 2 and then 3, -3.5 becomes -4 and then -3, and -2.5 stays -2
                        ' because -2.5 is less than -1.5.
                        If ValueData(0, j, 0) >= K(j, 0) + 0.5# Then
                            K(j, 0) += 1
                        End If
                        ' The same correction is applied independently to the imaginary part.
                        If ValueData(0, j, 1) >= K(j, 1) + 0.5# Then
                            K(j, 1) += 1
                        End If
                    Next
                Else
                    DispContant("Round2只接收1个参数", False)
                    Return False
                End If
            Case Else
                DispContant("无法识别的函数:" & comment, False)
                Return False
        End Select
        Return True
    End Function
#End Region
End Class
