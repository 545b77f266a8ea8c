' Evaluates named complex-valued functions over a batch of samples. A function name selects a
' case, the number of entries in arry gives the argument count, and each case reads the complex
' arguments for every sample out of ValueData, applies a Plural operator or method, and writes the
' complex result into K. Every case label in Run_s begins with "s" and every label in Run_p begins
' with "p"; the two methods share one signature, data layout and failure contract. Each returns
' True after filling K. If the name is unknown or the argument count is not accepted, it shows a
' message through DispContant and returns False before writing anything into K.
Option Strict Off
Option Explicit On

Imports System.Math
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Arguments are laid out as ValueData(argument, sample, part), where part 0 is the real
    ''' component and part 1 the imaginary one; results go to K(sample, part) with the same part
    ''' convention. The loop bound m is inclusive, so ValueData and K need at least m + 1 entries
    ''' along the sample dimension; m = 2 writes rows 0, 1 and 2. Only arry.Length is read, never
    ''' its elements, and arry must not be Nothing. The Plural parameters are ByRef scratch values,
    ''' so after a case has run, the caller's variables hold that case's inputs and result for the
    ''' last sample.
    ''' </summary>
    Private Function Run_s(ByRef z1 As Plural, ByRef z2 As Plural, ByRef z3 As Plural, ByRef z4 As Plural, ByRef z0 As Plural, ByRef m As Integer, ByRef K(,) As Double, ByRef ValueData(,,) As Double, ByRef arry() As String, ByRef comment As String) As Boolean
        ' Success is the default, and only the unknown-name and wrong-count branches overwrite it.
        ' When m is negative no loop body runs, and the function still returns True with K
        ' untouched.
        Run_s = True
        ' The labels are all lowercase, and a name that matches none of them falls through to Case
        ' Else and fails.
        Select Case comment
            Case "sub"
                ' The argument count is checked before the loop, which is why a rejected call
                ' never writes into K.
                If arry.Length = 2 Then
                    For j As Integer = 0 To m
                        ' Argument 0 of sample j goes into z1 and argument 1 into z2. For example,
                        ' the imaginary part of argument 1 at sample 2 is read from ValueData(1,
                        ' 2, 1).
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        ' Uses the subtraction operator defined for Plural, with argument 0 on the
                        ' left and argument 1 on the right.
                        z0 = z1 - z2
                        ' Each result fills one row of K, with the real part in column 0 and the
                        ' imaginary part in column 1.
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next j
                Else
                    ' The message says Sub takes only 2 arguments. Every failure branch in both
                    ' methods shows its text through DispContant with False as the second
                    ' argument.
                    DispContant("Sub只接收2个参数", False)
                    Run_s = False
                    Exit Function
                End If

            Case "sqrt"
                If arry.Length = 1 Then
                    For j As Integer = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        ' The single-argument cases call a Plural method through the current z0
                        ' but pass z1 as the input, then overwrite z0 with the returned value.
                        ' Only z1 is filled here.
                        z0 = z0.PluralSqrt(z1)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next j
                Else
                    DispContant("Sqrt只接收1个参数", False)
                    Run_s = False
                    Exit Function
                End If

            Case "sin"
                If arry.Length = 1 Then
                    For j As Integer = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z0 = z0.PluralSin(z1)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next j
                Else
                    DispContant("Sin只接收1个参数", False)
                    Run_s = False
                    Exit Function
                End If

            Case "sinh"
                If arry.Length = 1 Then
                    For j As Integer = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z0 = z0.PluralSinh(z1)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next j
                Else
                    DispContant("Sinh只接收1个参数", False)
                    Run_s = False
                    Exit Function
                End If

            Case "sign"
                If arry.Length = 1 Then
                    For j As Integer = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z0 = z0.PluralSign(z1)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next j
                Else
                    DispContant("Sign只接收1个参数", False)
                    Run_s = False
                    Exit Function
                End If

            Case "sec"
                If arry.Length = 1 Then
                    For j As Integer = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        ' Secant is formed as the reciprocal of PluralCos, by dividing the Double
                        ' 1.0 by a Plural; no separate secant method is called.
                        z0 = 1.0 / z0.PluralCos(z1)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next j
                Else
                    DispContant("Sec只接收1个参数", False)
                    Run_s = False
                    Exit Function
                End If

            Case "sech"
                If arry.Length = 1 Then
                    For j As Integer = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        ' Follows the same pattern as sec, taking the reciprocal of PluralCosh.
                        z0 = 1.0 / z0.PluralCosh(z1)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next j
                Else
                    DispContant("Sech只接收1个参数", False)
                    Run_s = False
                    Exit Function
                End If

            Case "struveh"
                ' With two arguments, Nothing goes in the third position instead of a value read
                ' from a third plane of ValueData.
                If arry.Length = 2 Then
                    For j As Integer = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        z0 = z0.PluralStruveH(z1, z2, Nothing)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next j
                ElseIf arry.Length = 3 Then
                    For j As Integer = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        z3.Real = ValueData(2, j, 0)
                        z3.Imag = ValueData(2, j, 1)
                        z0 = z0.PluralStruveH(z1, z2, z3)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next j
                Else
                    ' The message says StruveH takes only 2 to 3 arguments; a count of one, or of
                    ' four and above, ends here.
                    DispContant("StruveH只接收2-3个参数", False)
                    Run_s = False
                    Exit Function
                End If

            ' Mirrors the struveh case exactly, calling PluralStruveL with the same two-or-three
            ' argument handling.
            Case "struvel"
                If arry.Length = 2 Then
                    For j As Integer = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        z0 = z0.PluralStruveL(z1, z2, Nothing)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next j
                ElseIf arry.Length = 3 Then
                    For j As Integer = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        z3.Real = ValueData(2, j, 0)
                        z3.Imag = ValueData(2, j, 1)
                        z0 = z0.PluralStruveL(z1, z2, z3)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next j
                Else
                    DispContant("StruveL只接收2-3个参数", False)
                    Run_s = False
                    Exit Function
                End If

            ' The four spherical cases all call PluralSphericalBesselJorY and differ only in the
            ' integer literal in its third position: 1 here, 2 for sphericalbessely, 31 for
            ' sphericalhankel1 and 32 for sphericalhankel2. Editing one of those literals changes
            ' what that case returns while its label stays the same.
            Case "sphericalbesselj"
                If arry.Length = 2 Then
                    For j As Integer = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        ' As in the Struve cases, Nothing fills the last position when only two
                        ' arguments are given.
                        z0 = z0.PluralSphericalBesselJorY(z1, z2, 1, Nothing)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next j
                ElseIf arry.Length = 3 Then
                    For j As Integer = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        z3.Real = ValueData(2, j, 0)
                        z3.Imag = ValueData(2, j, 1)
                        ' The three-argument form passes z3 in the fourth position, after the
                        ' integer selector rather than directly after z2.
                        z0 = z0.PluralSphericalBesselJorY(z1, z2, 1, z3)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next j
                Else
                    DispContant("SphericalBesselJ只接收2-3个参数", False)
                    Run_s = False
                    Exit Function
                End If

            Case "sphericalbessely"
                If arry.Length = 2 Then
                    For j As Integer = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        z0 = z0.PluralSphericalBesselJorY(z1, z2, 2, Nothing)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next j
                ElseIf arry.Length = 3 Then
                    For j As Integer = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        z3.Real = ValueData(2, j, 0)
                        z3.Imag = ValueData(2, j, 1)
                        z0 = z0.PluralSphericalBesselJorY(z1, z2, 2, z3)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next j
                Else
                    DispContant("SphericalBesselY只接收2-3个参数", False)
                    Run_s = False
                    Exit Function
                End If

            Case "sphericalhankel1"
                If arry.Length = 2 Then
                    For j As Integer = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        z0 = z0.PluralSphericalBesselJorY(z1, z2, 31, Nothing)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next j
                ElseIf arry.Length = 3 Then
                    For j As Integer = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        z3.Real = ValueData(2, j, 0)
                        z3.Imag = ValueData(2, j, 1)
                        z0 = z0.PluralSphericalBesselJorY(z1, z2, 31, z3)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next j
                Else
                    DispContant("SphericalHankel1只接收2-3个参数", False)
                    Run_s = False
                    Exit Function
                End If

            ' Identical to sphericalhankel1 apart from the literal 32.
            Case "sphericalhankel2"
                If arry.Length = 2 Then
                    For j As Integer = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        z0 = z0.PluralSphericalBesselJorY(z1, z2, 32, Nothing)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next j
                ElseIf arry.Length = 3 Then
                    For j As Integer = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        z3.Real = ValueData(2, j, 0)
                        z3.Imag = ValueData(2, j, 1)
                        z0 = z0.PluralSphericalBesselJorY(z1, z2, 32, z3)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next j
                Else
                    DispContant("SphericalHankel2只接收2-3个参数", False)
                    Run_s = False
                    Exit Function
                End If

            ' Any name not listed above is rejected here, including every name handled by Run_p,
            ' with a message that quotes the name exactly as received.
            Case Else
                DispContant("无法识别的函数:" & comment, False)
                Run_s = False
                Exit Function

        End Select

    End Function

    ''' <summary>
    ''' Same contract and data layout as Run_s: argument i of sample j sits in ValueData(i, j,
    ''' 0..1), the result goes to K(j, 0..1), m is inclusive, and the method returns True on success
    ''' or False after a DispContant message. The cases here read at most two complex argument
    ''' planes, plus the real part of a third value for polylogarithmli.
    ''' </summary>
    Private Function Run_p(ByRef z1 As Plural, ByRef z2 As Plural, ByRef z3 As Plural, ByRef z4 As Plural, ByRef z0 As Plural, ByRef m As Integer, ByRef K(,) As Double, ByRef ValueData(,,) As Double, ByRef arry() As String, ByRef comment As String) As Boolean
        ' Stays True unless a branch below rejects the call.
        Run_p = True
        Select Case comment

            Case "pow"
                If arry.Length = 2 Then
                    For j As Integer = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        ' Applies the ^ operator defined for Plural, with argument 0 as the base
                        ' and argument 1 as the exponent.
                        z0 = z1 ^ z2
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next j
                Else
                    DispContant("Pow只接收2个参数", False)
                    Run_p = False
                    Exit Function
                End If

            Case "polylogarithmli"
                If arry.Length = 2 Then
                    For j As Integer = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        ' With two arguments, the fixed literal 1000 goes into the integer third
                        ' parameter of PluralPolylogarithmLi.
                        z0 = z0.PluralPolylogarithmLi(z1, z2, 1000)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next j
                ElseIf arry.Length = 3 Then
                    For j As Integer = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        ' Only the real part of the third argument is used; its imaginary part is
                        ' ignored. Abs drops the sign, and CInt rounds to the nearest integer with
                        ' ties going to the even value, so -12.5 becomes 12 and 7.5 becomes 8. A
                        ' real part outside the Integer range makes CInt throw an
                        ' OverflowException, which this method does not catch.
                        z0 = z0.PluralPolylogarithmLi(z1, z2, CInt(Abs(ValueData(2, j, 0))))
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next j
                Else
                    ' The message lists 2 to 3 arguments, matching the two counts accepted above.
                    DispContant("PolylogarithmLi只接收2-3个参数", False)
                    Run_p = False
                    Exit Function
                End If

            ' Each polynomial case accepts exactly two arguments and calls PluralPolyGetValue with
            ' an integer selector in the third position. Across these cases the selectors run from
            ' 1 to 12, one per label, so editing a literal sends a label to a different
            ' computation.
            Case "polybernoulli"
                If arry.Length = 2 Then
                    For j As Integer = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        ' z1 and z2 keep the argument order of ValueData, so argument 0 is always
                        ' passed before argument 1.
                        z0 = z0.PluralPolyGetValue(z1, z2, 4)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next j
                Else
                    DispContant("PolyBernoulli只接收2个参数", False)
                    Run_p = False
                    Exit Function
                End If

            Case "polychebyshevt"
                If arry.Length = 2 Then
                    For j As Integer = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        z0 = z0.PluralPolyGetValue(z1, z2, 5)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next j
                Else
                    DispContant("PolyChebyshevT只接收2个参数", False)
                    Run_p = False
                    Exit Function
                End If

            Case "polychebyshevu"
                If arry.Length = 2 Then
                    For j As Integer = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        z0 = z0.PluralPolyGetValue(z1, z2, 6)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next j
                Else
                    DispContant("PolyChebyshevU只接收2个参数", False)
                    Run_p = False
                    Exit Function
                End If

            Case "polyeuler"
                If arry.Length = 2 Then
                    For j As Integer = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        z0 = z0.PluralPolyGetValue(z1, z2, 3)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next j
                Else
                    DispContant("PolyEuler只接收2个参数", False)
                    Run_p = False
                    Exit Function
                End If

            Case "polyhermite"
                If arry.Length = 2 Then
                    For j As Integer = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        z0 = z0.PluralPolyGetValue(z1, z2, 7)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next j
                Else
                    DispContant("PolyHermite只接收2个参数", False)
                    Run_p = False
                    Exit Function
                End If

            Case "polylaguerre"
                If arry.Length = 2 Then
                    For j As Integer = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        ' polylaguerre and polylegendre appear after polyhermite in the Select but
                        ' carry the lowest selectors, 1 and 2. The selector, not the position of
                        ' the case, decides the computation.
                        z0 = z0.PluralPolyGetValue(z1, z2, 1)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next j
                Else
                    DispContant("PolyLaguerre只接收2个参数", False)
                    Run_p = False
                    Exit Function
                End If

            Case "polylegendre"
                If arry.Length = 2 Then
                    For j As Integer = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        z0 = z0.PluralPolyGetValue(z1, z2, 2)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next j
                Else
                    DispContant("PolyLegendre只接收2个参数", False)
                    Run_p = False
                    Exit Function
                End If

            Case "polylucas"
                If arry.Length = 2 Then
                    For j As Integer = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        z0 = z0.PluralPolyGetValue(z1, z2, 8)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next j
                Else
                    DispContant("PolyLucas只接收2个参数", False)
                    Run_p = False
                    Exit Function
                End If

            Case "polypell"
                If arry.Length = 2 Then
                    For j As Integer = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        z0 = z0.PluralPolyGetValue(z1, z2, 9)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next j
                Else
                    DispContant("PolyPell只接收2个参数", False)
                    Run_p = False
                    Exit Function
                End If

            Case "polyrook"
                If arry.Length = 2 Then
                    For j As Integer = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        z0 = z0.PluralPolyGetValue(z1, z2, 10)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next j
                Else
                    DispContant("PolyRook只接收2个参数", False)
                    Run_p = False
                    Exit Function
                End If

            Case "polyspread"
                If arry.Length = 2 Then
                    For j As Integer = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        z0 = z0.PluralPolyGetValue(z1, z2, 11)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next j
                Else
                    DispContant("PolySpread只接收2个参数", False)
                    Run_p = False
                    Exit Function
                End If

            Case "polytouchard"
                If arry.Length = 2 Then
                    For j As Integer = 0 To m
                        z1.Real = ValueData(0, j, 0)
                        z1.Imag = ValueData(0, j, 1)
                        z2.Real = ValueData(1, j, 0)
                        z2.Imag = ValueData(1, j, 1)
                        z0 = z0.PluralPolyGetValue(z1, z2, 12)
                        K(j, 0) = z0.Real
                        K(j, 1) = z0.Imag
                    Next j
                Else
                    DispContant("PolyTouchard只接收2个参数", False)
                    Run_p = False
                    Exit Function
                End If

            ' Names handled by Run_s, such as sin, are rejected here, just as Run_s rejects these
            ' names, so each name has to reach the method that lists it.
            Case Else
                DispContant("无法识别的函数:" & comment, False)
                Run_p = False
                Exit Function

        End Select

    End Function

End Class
