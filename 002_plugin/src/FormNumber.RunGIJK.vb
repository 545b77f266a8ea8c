' Evaluates named special functions of complex arguments over a batch of samples, with one
' dispatcher per initial letter of the function name (g, i, j, k). Each dispatcher gets the
' lowercase name in comment. It uses the length of arry as the argument count and reads inputs
' from ValueData(argument, sample, part), where part 0 is the real component and 1 the imaginary.
' It loops t from 0 to m inclusive and writes each result to K(t, 0) for the real part and K(t, 1)
' for the imaginary part. The Plural parameters z0 to z4 are ByRef scratch values, so their last
' contents stay visible to the caller. On a wrong argument count or an unknown name, DispContant
' shows a message and the dispatcher returns False.
Imports System.Math
Imports MathSwordDraw.MathSwordDraw

Partial Public Class FormNumber
    Inherits Form

    ''' <summary>
    ''' Handles the gamma family and the Gudermannian variants. Only the length of arry is consulted
    ''' here, never its contents. K must have at least m + 1 rows and ValueData at least m + 1
    ''' samples per argument. If m is negative, no loop body runs and the function returns True
    ''' without writing anything.
    ''' </summary>
    Private Function Run_g(ByRef z1 As Plural, ByRef z2 As Plural, ByRef z3 As Plural, ByRef z4 As Plural, ByRef z0 As Plural, ByRef m As Integer, ByRef K(,) As Double, ByRef ValueData(,,) As Double, ByRef arry() As String, ByRef comment As String) As Boolean
        ' Matching is exact and case-sensitive, so the name must already be lowercased; any other
        ' spelling falls to Case Else.
        Select Case comment
            Case "gamma"
                If arry.Length = 1 Then
                    ' The loop bound is inclusive, so m = 4 processes five samples, t = 0 to 4.
                    For t = 0 To m
                        z1.Real = ValueData(0, t, 0)
                        z1.Imag = ValueData(0, t, 1)
                        ' The result is assigned back into z0, so after the loop z0 holds the
                        ' value for the last sample.
                        z0 = z0.PluralGamma(z1)
                        K(t, 0) = z0.Real
                        K(t, 1) = z0.Imag
                    Next
                Else
                    DispContant("Gamma只接收1个参数", False)
                    Return False
                End If
            Case "gammaincompletelower"
                ' Exactly two arguments are required; slice 0 of ValueData becomes z1 and slice 1
                ' becomes z2.
                If arry.Length = 2 Then
                    For t = 0 To m
                        z1.Real = ValueData(0, t, 0)
                        z1.Imag = ValueData(0, t, 1)
                        z2.Real = ValueData(1, t, 0)
                        z2.Imag = ValueData(1, t, 1)
                        z0 = z0.PluralGammaLower(z1, z2)
                        K(t, 0) = z0.Real
                        K(t, 1) = z0.Imag
                    Next
                Else
                    DispContant("GammaIncompleteLower只接收2个参数", False)
                    Return False
                End If
            Case "gammaincompleteupper"
                If arry.Length = 2 Then
                    For t = 0 To m
                        z1.Real = ValueData(0, t, 0)
                        z1.Imag = ValueData(0, t, 1)
                        z2.Real = ValueData(1, t, 0)
                        z2.Imag = ValueData(1, t, 1)
                        ' Takes the same two inputs in the same order as the lower variant, so the
                        ' two differ only in which library method is called.
                        z0 = z0.PluralGammaUpper(z1, z2)
                        K(t, 0) = z0.Real
                        K(t, 1) = z0.Imag
                    Next
                Else
                    DispContant("GammaIncompleteUpper只接收2个参数", False)
                    Return False
                End If
            ' Computes 2·atan(e^z) − π/2. For z = 0: exp gives 1, atan(1) = π/4, doubling gives
            ' π/2, and subtracting π/2 leaves 0.
            Case "gudermannian"
                If arry.Length = 1 Then
                    For t = 0 To m
                        z1.Real = ValueData(0, t, 0)
                        z1.Imag = ValueData(0, t, 1)
                        z2 = z1.PluralExp(z1)
                        ' z1 is overwritten with the arctangent, which is harmless because the
                        ' next iteration reloads z1 from ValueData.
                        z1 = z1.PluralAtan(z2, True)
                        z0 = z1 + z1
                        ' π/2 is a real constant, so only the real part is shifted and the
                        ' imaginary part of the doubled arctangent passes through unchanged.
                        z0.Real -= Math.PI / 2
                        K(t, 0) = z0.Real
                        K(t, 1) = z0.Imag
                    Next
                Else
                    DispContant("Gudermannian只接收1个参数", False)
                    Return False
                End If
            ' Same pipeline as gudermannian, except that False is passed to PluralAtan instead of
            ' True.
            Case "gudermannian2"
                If arry.Length = 1 Then
                    For t = 0 To m
                        z1.Real = ValueData(0, t, 0)
                        z1.Imag = ValueData(0, t, 1)
                        z2 = z1.PluralExp(z1)
                        z1 = z1.PluralAtan(z2, False)
                        z0 = z1 + z1
                        z0.Real -= Math.PI / 2
                        K(t, 0) = z0.Real
                        K(t, 1) = z0.Imag
                    Next
                Else
                    DispContant("Gudermannian2只接收1个参数", False)
                    Return False
                End If
            Case Else
                ' The message means "unrecognized function:" followed by the name that failed to
                ' match.
                DispContant("无法识别的函数:" & comment, False)
                Return False
        End Select
        ' Reaching this line means every sample from 0 to m was written for the matched function.
        Return True
    End Function
    ''' <summary>
    ''' Handles the imag, int, inverse-function and inverse Gudermannian/haversine names. It follows
    ''' the same layout and return convention as Run_g.
    ''' </summary>
    Private Function Run_i(ByRef z1 As Plural, ByRef z2 As Plural, ByRef z3 As Plural, ByRef z4 As Plural, ByRef z0 As Plural, ByRef m As Integer, ByRef K(,) As Double, ByRef ValueData(,,) As Double, ByRef arry() As String, ByRef comment As String) As Boolean
        Select Case comment
            Case "imag"
                If arry.Length = 1 Then
                    For t = 0 To m
                        ' Only column 0 receives the imaginary part of argument 0. Column 1 of K
                        ' is not written in this case and keeps whatever it held before.
                        K(t, 0) = ValueData(0, t, 1)
                    Next
                Else
                    DispContant("Imag只接收1个参数", False)
                    Return False
                End If
            Case "inversegamma"
                If arry.Length = 2 Then
                    For t = 0 To m
                        z1.Real = ValueData(0, t, 0)
                        z1.Imag = ValueData(0, t, 1)
                        z2.Real = ValueData(1, t, 0)
                        z2.Imag = ValueData(1, t, 1)
                        ' PluralInverseFunction chooses its function through the last argument: 1
                        ' here with two inputs, and Nothing fills the unused third slot.
                        z0 = z0.PluralInverseFunction(z1, z2, Nothing, 1)
                        K(t, 0) = z0.Real
                        K(t, 1) = z0.Imag
                    Next
                Else
                    DispContant("InverseGamma只接收2个参数", False)
                    Return False
                End If
            Case "inversebeta"
                If arry.Length = 3 Then
                    For t = 0 To m
                        z1.Real = ValueData(0, t, 0)
                        z1.Imag = ValueData(0, t, 1)
                        z2.Real = ValueData(1, t, 0)
                        z2.Imag = ValueData(1, t, 1)
                        z3.Real = ValueData(2, t, 0)
                        z3.Imag = ValueData(2, t, 1)
                        ' Selector 2 takes all three inputs, read from slices 0, 1 and 2 of
                        ' ValueData.
                        z0 = z0.PluralInverseFunction(z1, z2, z3, 2)
                        K(t, 0) = z0.Real
                        K(t, 1) = z0.Imag
                    Next
                Else
                    DispContant("InverseBeta只接收3个参数", False)
                    Return False
                End If
            Case "inverseerf"
                If arry.Length = 1 Then
                    For t = 0 To m
                        z1.Real = ValueData(0, t, 0)
                        z1.Imag = ValueData(0, t, 1)
                        ' Selector 3 uses only the first input, so both remaining slots are passed
                        ' as Nothing.
                        z0 = z0.PluralInverseFunction(z1, Nothing, Nothing, 3)
                        K(t, 0) = z0.Real
                        K(t, 1) = z0.Imag
                    Next
                Else
                    DispContant("InverseErf只接收1个参数", False)
                    Return False
                End If
            Case "int"
                If arry.Length = 1 Then
                    For t = 0 To m
                        ' Each component is truncated toward zero on its own, without any Plural
                        ' call. For example, −2.7 + 3.9i becomes −2 + 3i.
                        K(t, 0) = Math.Truncate(ValueData(0, t, 0))
                        K(t, 1) = Math.Truncate(ValueData(0, t, 1))
                    Next
                Else
                    DispContant("Int只接收1个参数", False)
                    Return False
                End If
            ' Computes asinh(tan z). For z = 0: tan gives 0 and asinh(0) = 0.
            Case "invgudermannian"
                If arry.Length = 1 Then
                    For t = 0 To m
                        z1.Real = ValueData(0, t, 0)
                        z1.Imag = ValueData(0, t, 1)
                        z2 = z1.PluralTan(z1)
                        z0 = z1.PluralAsinh(z2, True)
                        K(t, 0) = z0.Real
                        K(t, 1) = z0.Imag
                    Next
                Else
                    DispContant("InvGudermannian只接收1个参数", False)
                    Return False
                End If
            Case "invgudermannian2"
                If arry.Length = 1 Then
                    For t = 0 To m
                        z1.Real = ValueData(0, t, 0)
                        z1.Imag = ValueData(0, t, 1)
                        z2 = z1.PluralTan(z1)
                        ' Same as invgudermannian except that False is passed to PluralAsinh.
                        z0 = z1.PluralAsinh(z2, False)
                        K(t, 0) = z0.Real
                        K(t, 1) = z0.Imag
                    Next
                Else
                    DispContant("InvGudermannian2只接收1个参数", False)
                    Return False
                End If
            ' Computes 2·asin(√z). For z = 0.5: √0.5 ≈ 0.7071, asin gives π/4, and doubling gives
            ' π/2.
            Case "inversehaversine"
                If arry.Length = 1 Then
                    For t = 0 To m
                        z1.Real = ValueData(0, t, 0)
                        z1.Imag = ValueData(0, t, 1)
                        z2 = z1.PluralSqrt(z1)
                        ' The arcsine result replaces z1 and is then doubled by adding it to
                        ' itself. z1 is reloaded from ValueData on the next iteration.
                        z1 = z2.PluralAsin(z2, True)
                        z0 = z1 + z1
                        K(t, 0) = z0.Real
                        K(t, 1) = z0.Imag
                    Next
                Else
                    DispContant("InverseHaversine只接收1个参数", False)
                    Return False
                End If
            Case "inversehaversine2"
                If arry.Length = 1 Then
                    For t = 0 To m
                        z1.Real = ValueData(0, t, 0)
                        z1.Imag = ValueData(0, t, 1)
                        z2 = z1.PluralSqrt(z1)
                        ' Differs from inversehaversine only in the False flag passed to
                        ' PluralAsin.
                        z1 = z2.PluralAsin(z2, False)
                        z0 = z1 + z1
                        K(t, 0) = z0.Real
                        K(t, 1) = z0.Imag
                    Next
                Else
                    DispContant("InverseHaversine2只接收1个参数", False)
                    Return False
                End If
            Case Else
                DispContant("无法识别的函数:" & comment, False)
                Return False
        End Select
        Return True
    End Function
    ''' <summary>
    ''' Handles the Jacobi names. The elliptic functions share one library method, and the amplitude
    ''' variants apply an arcsine to its selector-1 output.
    ''' </summary>
    Private Function Run_j(ByRef z1 As Plural, ByRef z2 As Plural, ByRef z3 As Plural, ByRef z4 As Plural, ByRef z0 As Plural, ByRef m As Integer, ByRef K(,) As Double, ByRef ValueData(,,) As Double, ByRef arry() As String, ByRef comment As String) As Boolean
        Select Case comment
            Case "jacobicn"
                If arry.Length = 2 Then
                    For t = 0 To m
                        z1.Real = ValueData(0, t, 0)
                        z1.Imag = ValueData(0, t, 1)
                        z2.Real = ValueData(1, t, 0)
                        z2.Imag = ValueData(1, t, 1)
                        ' The third argument chooses the function: 2 for this case, 1 for jacobisn
                        ' and 3 for jacobidn. The selectors do not follow the order of the cases
                        ' here.
                        z0 = z0.PluralJacobiSnCnDn(z1, z2, 2)
                        K(t, 0) = z0.Real
                        K(t, 1) = z0.Imag
                    Next
                Else
                    DispContant("JacobiCn只接收2个参数", False)
                    Return False
                End If
            Case "jacobisn"
                If arry.Length = 2 Then
                    For t = 0 To m
                        z1.Real = ValueData(0, t, 0)
                        z1.Imag = ValueData(0, t, 1)
                        z2.Real = ValueData(1, t, 0)
                        z2.Imag = ValueData(1, t, 1)
                        z0 = z0.PluralJacobiSnCnDn(z1, z2, 1)
                        K(t, 0) = z0.Real
                        K(t, 1) = z0.Imag
                    Next
                Else
                    DispContant("JacobiSn只接收2个参数", False)
                    Return False
                End If
            Case "jacobidn"
                If arry.Length = 2 Then
                    For t = 0 To m
                        z1.Real = ValueData(0, t, 0)
                        z1.Imag = ValueData(0, t, 1)
                        z2.Real = ValueData(1, t, 0)
                        z2.Imag = ValueData(1, t, 1)
                        z0 = z0.PluralJacobiSnCnDn(z1, z2, 3)
                        K(t, 0) = z0.Real
                        K(t, 1) = z0.Imag
                    Next
                Else
                    DispContant("JacobiDn只接收2个参数", False)
                    Return False
                End If
            Case "jacobizeta"
                If arry.Length = 2 Then
                    For t = 0 To m
                        z1.Real = ValueData(0, t, 0)
                        z1.Imag = ValueData(0, t, 1)
                        z2.Real = ValueData(1, t, 0)
                        z2.Imag = ValueData(1, t, 1)
                        ' The zeta function has its own method and needs no selector.
                        z0 = z0.PluralJacobiZeta(z1, z2)
                        K(t, 0) = z0.Real
                        K(t, 1) = z0.Imag
                    Next
                Else
                    DispContant("JacobiZeta只接收2个参数", False)
                    Return False
                End If
            Case "jacobiamplitude"
                If arry.Length = 2 Then
                    For t = 0 To m
                        z1.Real = ValueData(0, t, 0)
                        z1.Imag = ValueData(0, t, 1)
                        z2.Real = ValueData(1, t, 0)
                        z2.Imag = ValueData(1, t, 1)
                        ' The selector-1 result is kept in z3, and its arcsine becomes the output.
                        ' z3 is therefore overwritten on every sample.
                        z3 = z0.PluralJacobiSnCnDn(z1, z2, 1)
                        z0 = z0.PluralAsin(z3, True)
                        K(t, 0) = z0.Real
                        K(t, 1) = z0.Imag
                    Next
                Else
                    DispContant("JacobiAmplitude只接收2个参数", False)
                    Return False
                End If
            Case "jacobiamplitude2"
                If arry.Length = 2 Then
                    For t = 0 To m
                        z1.Real = ValueData(0, t, 0)
                        z1.Imag = ValueData(0, t, 1)
                        z2.Real = ValueData(1, t, 0)
                        z2.Imag = ValueData(1, t, 1)
                        z3 = z0.PluralJacobiSnCnDn(z1, z2, 1)
                        ' Same as jacobiamplitude except that False is passed to PluralAsin.
                        z0 = z0.PluralAsin(z3, False)
                        K(t, 0) = z0.Real
                        K(t, 1) = z0.Imag
                    Next
                Else
                    DispContant("JacobiAmplitude2只接收2个参数", False)
                    Return False
                End If
            Case Else
                ' Any name outside the six listed Jacobi forms is reported here and stops the
                ' evaluation.
                DispContant("无法识别的函数:" & comment, False)
                Return False
        End Select
        Return True
    End Function
    ''' <summary>
    ''' Handles the four Kelvin names. Each accepts either two or three arguments and uses a
    ''' separate loop for each count.
    ''' </summary>
    Private Function Run_k(ByRef z1 As Plural, ByRef z2 As Plural, ByRef z3 As Plural, ByRef z4 As Plural, ByRef z0 As Plural, ByRef m As Integer, ByRef K(,) As Double, ByRef ValueData(,,) As Double, ByRef arry() As String, ByRef comment As String) As Boolean
        Select Case comment
            Case "kelvinbei"
                ' With two arguments, Nothing is passed in the third position, and z3 is neither
                ' read nor changed.
                If arry.Length = 2 Then
                    For t = 0 To m
                        z1.Real = ValueData(0, t, 0)
                        z1.Imag = ValueData(0, t, 1)
                        z2.Real = ValueData(1, t, 0)
                        z2.Imag = ValueData(1, t, 1)
                        z0 = z0.PluralKelvinBei(z1, z2, Nothing)
                        K(t, 0) = z0.Real
                        K(t, 1) = z0.Imag
                    Next
                ElseIf arry.Length = 3 Then
                    For t = 0 To m
                        z1.Real = ValueData(0, t, 0)
                        z1.Imag = ValueData(0, t, 1)
                        z2.Real = ValueData(1, t, 0)
                        z2.Imag = ValueData(1, t, 1)
                        z3.Real = ValueData(2, t, 0)
                        z3.Imag = ValueData(2, t, 1)
                        z0 = z0.PluralKelvinBei(z1, z2, z3)
                        K(t, 0) = z0.Real
                        K(t, 1) = z0.Imag
                    Next
                Else
                    ' The message states that two to three arguments are accepted. One argument,
                    ' or four or more, ends up here.
                    DispContant("KelvinBei只接收2-3个参数", False)
                    Return False
                End If
            Case "kelvinber"
                If arry.Length = 2 Then
                    For t = 0 To m
                        z1.Real = ValueData(0, t, 0)
                        z1.Imag = ValueData(0, t, 1)
                        z2.Real = ValueData(1, t, 0)
                        z2.Imag = ValueData(1, t, 1)
                        z0 = z0.PluralKelvinBer(z1, z2, Nothing)
                        K(t, 0) = z0.Real
                        K(t, 1) = z0.Imag
                    Next
                ElseIf arry.Length = 3 Then
                    For t = 0 To m
                        z1.Real = ValueData(0, t, 0)
                        z1.Imag = ValueData(0, t, 1)
                        z2.Real = ValueData(1, t, 0)
                        z2.Imag = ValueData(1, t, 1)
                        z3.Real = ValueData(2, t, 0)
                        z3.Imag = ValueData(2, t, 1)
                        z0 = z0.PluralKelvinBer(z1, z2, z3)
                        K(t, 0) = z0.Real
                        K(t, 1) = z0.Imag
                    Next
                Else
                    DispContant("KelvinBer只接收2-3个参数", False)
                    Return False
                End If
            Case "kelvinker"
                If arry.Length = 2 Then
                    For t = 0 To m
                        z1.Real = ValueData(0, t, 0)
                        z1.Imag = ValueData(0, t, 1)
                        z2.Real = ValueData(1, t, 0)
                        z2.Imag = ValueData(1, t, 1)
                        ' ker and kei share PluralKelvin_KerOrKei: True is passed for kelvinker
                        ' and False for kelvinkei.
                        z0 = z0.PluralKelvin_KerOrKei(z1, z2, Nothing, True)
                        K(t, 0) = z0.Real
                        K(t, 1) = z0.Imag
                    Next
                ElseIf arry.Length = 3 Then
                    For t = 0 To m
                        z1.Real = ValueData(0, t, 0)
                        z1.Imag = ValueData(0, t, 1)
                        z2.Real = ValueData(1, t, 0)
                        z2.Imag = ValueData(1, t, 1)
                        z3.Real = ValueData(2, t, 0)
                        z3.Imag = ValueData(2, t, 1)
                        z0 = z0.PluralKelvin_KerOrKei(z1, z2, z3, True)
                        K(t, 0) = z0.Real
                        K(t, 1) = z0.Imag
                    Next
                Else
                    DispContant("KelvinKer只接收2-3个参数", False)
                    Return False
                End If
            Case "kelvinkei"
                If arry.Length = 2 Then
                    For t = 0 To m
                        z1.Real = ValueData(0, t, 0)
                        z1.Imag = ValueData(0, t, 1)
                        z2.Real = ValueData(1, t, 0)
                        z2.Imag = ValueData(1, t, 1)
                        ' Passes False for the same two-argument form used by kelvinker, so the
                        ' two cases differ only in this flag.
                        z0 = z0.PluralKelvin_KerOrKei(z1, z2, Nothing, False)
                        K(t, 0) = z0.Real
                        K(t, 1) = z0.Imag
                    Next
                ElseIf arry.Length = 3 Then
                    For t = 0 To m
                        z1.Real = ValueData(0, t, 0)
                        z1.Imag = ValueData(0, t, 1)
                        z2.Real = ValueData(1, t, 0)
                        z2.Imag = ValueData(1, t, 1)
                        z3.Real = ValueData(2, t, 0)
                        z3.Imag = ValueData(2, t, 1)
                        z0 = z0.PluralKelvin_KerOrKei(z1, z2, z3, False)
                        K(t, 0) = z0.Real
                        K(t, 1) = z0.Imag
                    Next
                Else
                    DispContant("KelvinKei只接收2-3个参数", False)
                    Return False
                End If
            Case Else
                ' An unknown name returns False without touching K.
                DispContant("无法识别的函数:" & comment, False)
                Return False
        End Select
        Return True
    End Function
End Class
