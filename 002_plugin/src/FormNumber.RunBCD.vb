' Evaluates a named complex function point by point over a batch of inputs, for function names
' beginning with b, c or d. Each of Run_b, Run_c and Run_d takes the lowercase function name in
' comment and checks that arry has an allowed length. It then walks indices 0 through m, reading
' argument j at point i from ValueData(j, i, 0) as the real part and ValueData(j, i, 1) as the
' imaginary part, and stores each result's parts in K(i, 0) and K(i, 1). The Plural holders z1 to
' z4 and z0 are passed ByRef and reused for every point, so after a call the caller's variables
' keep the last point's arguments and result. A wrong argument count or an unknown name shows a
' message through DispContant and returns False before K is written; otherwise the function
' returns True.
Partial Public Class FormNumber
    Inherits Form

    ''' <summary>
    ''' Handles the four Bessel names, which share one shape and differ only in the Plural method
    ''' called; each method always receives three Plural arguments, so the two-argument form must
    ''' supply the third itself.
    ''' </summary>
    Private Function Run_b(ByRef z1 As Plural, ByRef z2 As Plural, ByRef z3 As Plural, ByRef z4 As Plural, ByRef z0 As Plural, ByRef m As Int32, ByRef K(,) As Double, ByRef ValueData(,,) As Double, ByRef arry() As String, ByRef comment As String) As Boolean
        ' comment carries the function name to dispatch on, not a remark.
        Select Case comment
            Case "besseli"
                ' arry is used only for its length, which gives the argument count; its strings
                ' are not read here, and the values themselves come from ValueData.
                If arry.Length = 2 Then '1参数,2变元
                    ' The loop runs 0 to m inclusive, so ValueData's second dimension and K's
                    ' first need at least m + 1 entries; with m = -1 no point is computed and True
                    ' is still returned.
                    For i = 0 To m
                        '定义自变量
                        z1.Real = ValueData(0, i, 0) : z1.Imag = ValueData(0, i, 1) : z2.Real = ValueData(1, i, 0) : z2.Imag = ValueData(1, i, 1)
                        ' With only two arguments, the third Bessel argument is fixed at 2000 + 0i
                        ' for every point.
                        z3.Real = 2000 : z3.Imag = 0
                        '计算
                        z0 = z0.PluralBesselI(z1, z2, z3)
                        '记录数值
                        K(i, 0) = z0.Real : K(i, 1) = z0.Imag
                    Next
                ElseIf arry.Length = 3 Then
                    ' With three arguments, slice ValueData(2, i, *) replaces the fixed 2000, so
                    ' the caller controls that value per point.
                    For i = 0 To m
                        '定义自变量
                        z1.Real = ValueData(0, i, 0) : z1.Imag = ValueData(0, i, 1) : z2.Real = ValueData(1, i, 0) : z2.Imag = ValueData(1, i, 1) : z3.Real = ValueData(2, i, 0) : z3.Imag = ValueData(2, i, 1)
                        '计算
                        z0 = z0.PluralBesselI(z1, z2, z3)
                        '记录数值
                        K(i, 0) = z0.Real : K(i, 1) = z0.Imag
                    Next
                Else
                    ' The count is rejected before any loop runs, so K is left unchanged and a
                    ' False return means no results were written.
                    DispContant("BesselI只接收2-3个参数", False) : Return False
                End If
            Case "besselj"
                If arry.Length = 2 Then '1参数,2变元
                    For i = 0 To m
                        '定义自变量
                        z1.Real = ValueData(0, i, 0) : z1.Imag = ValueData(0, i, 1) : z2.Real = ValueData(1, i, 0) : z2.Imag = ValueData(1, i, 1)
                        z3.Real = 2000 : z3.Imag = 0
                        '计算
                        z0 = z0.PluralBesselJ(z1, z2, z3)
                        '记录数值
                        K(i, 0) = z0.Real : K(i, 1) = z0.Imag
                    Next
                ElseIf arry.Length = 3 Then
                    For i = 0 To m
                        '定义自变量
                        z1.Real = ValueData(0, i, 0) : z1.Imag = ValueData(0, i, 1) : z2.Real = ValueData(1, i, 0) : z2.Imag = ValueData(1, i, 1) : z3.Real = ValueData(2, i, 0) : z3.Imag = ValueData(2, i, 1)
                        '计算
                        z0 = z0.PluralBesselJ(z1, z2, z3)
                        '记录数值
                        K(i, 0) = z0.Real : K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("BesselJ只接收2-3个参数", False) : Return False
                End If
            ' besselk repeats the besseli structure, including the fixed 2000 third argument in
            ' the two-argument form, but calls PluralBesselK.
            Case "besselk"
                If arry.Length = 2 Then '1参数,2变元
                    For i = 0 To m
                        '定义自变量
                        z1.Real = ValueData(0, i, 0) : z1.Imag = ValueData(0, i, 1) : z2.Real = ValueData(1, i, 0) : z2.Imag = ValueData(1, i, 1)
                        z3.Real = 2000 : z3.Imag = 0
                        '计算
                        z0 = z0.PluralBesselK(z1, z2, z3)
                        '记录数值
                        K(i, 0) = z0.Real : K(i, 1) = z0.Imag
                    Next
                ElseIf arry.Length = 3 Then
                    For i = 0 To m
                        '定义自变量
                        z1.Real = ValueData(0, i, 0) : z1.Imag = ValueData(0, i, 1) : z2.Real = ValueData(1, i, 0) : z2.Imag = ValueData(1, i, 1) : z3.Real = ValueData(2, i, 0) : z3.Imag = ValueData(2, i, 1)
                        '计算
                        z0 = z0.PluralBesselK(z1, z2, z3)
                        '记录数值
                        K(i, 0) = z0.Real : K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("BesselK只接收2-3个参数", False) : Return False
                End If
            ' bessely follows the same structure again with PluralBesselY.
            Case "bessely"
                If arry.Length = 2 Then '1参数,2变元
                    For i = 0 To m
                        '定义自变量
                        z1.Real = ValueData(0, i, 0) : z1.Imag = ValueData(0, i, 1) : z2.Real = ValueData(1, i, 0) : z2.Imag = ValueData(1, i, 1)
                        z3.Real = 2000 : z3.Imag = 0
                        '计算
                        z0 = z0.PluralBesselY(z1, z2, z3)
                        '记录数值
                        K(i, 0) = z0.Real : K(i, 1) = z0.Imag
                    Next
                ElseIf arry.Length = 3 Then
                    For i = 0 To m
                        '定义自变量
                        z1.Real = ValueData(0, i, 0) : z1.Imag = ValueData(0, i, 1) : z2.Real = ValueData(1, i, 0) : z2.Imag = ValueData(1, i, 1) : z3.Real = ValueData(2, i, 0) : z3.Imag = ValueData(2, i, 1)
                        '计算
                        z0 = z0.PluralBesselY(z1, z2, z3)
                        '记录数值
                        K(i, 0) = z0.Real : K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("BesselY只接收2-3个参数", False) : Return False
                End If
            Case Else
                ' An unrecognised name is reported with the name appended to the message, for
                ' example a comment of "bessel" shows the message followed by bessel, and the
                ' caller gets False.
                DispContant("无法识别的函数:" & comment, False) : Return False
        End Select
        ' Reached only after a matched case has finished its loop.
        Return True
    End Function

    ''' <summary>
    ''' Covers the c names: conjugate, trig and hyperbolic functions and their reciprocals, the
    ''' cosine integral, and the Coulomb wave function, with the same count check and per-point loop
    ''' as Run_b.
    ''' </summary>
    Private Function Run_c(ByRef z1 As Plural, ByRef z2 As Plural, ByRef z3 As Plural, ByRef z4 As Plural, ByRef z0 As Plural, ByRef m As Int32, ByRef K(,) As Double, ByRef ValueData(,,) As Double, ByRef arry() As String, ByRef comment As String) As Boolean
        Select Case comment
            Case "conj"
                If arry.Length = 1 Then
                    For i = 0 To m
                        ' Conjugation works directly on the stored parts without a Plural: the
                        ' real part is copied and the imaginary part negated, so 3 + 4i at point i
                        ' becomes 3 - 4i.
                        K(i, 0) = ValueData(0, i, 0)
                        K(i, 1) = -ValueData(0, i, 1)
                    Next
                Else
                    DispContant("Conj只接收1个参数", False) : Return False
                End If
            Case "cos"
                ' Each one-argument case reads only slice 0 of ValueData, because the count check
                ' allows exactly one argument.
                If arry.Length = 1 Then
                    For i = 0 To m
                        '定义自变量
                        z1.Real = ValueData(0, i, 0) : z1.Imag = ValueData(0, i, 1)
                        '计算
                        z0 = z0.PluralCos(z1)
                        '记录数值
                        K(i, 0) = z0.Real : K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("Cos只接收1个参数", False) : Return False
                End If
            ' Cot has no Plural method of its own here and is formed as 1 divided by PluralTan, so
            ' points where the tangent is zero depend on how Plural's division treats a zero
            ' denominator.
            Case "cot"
                If arry.Length = 1 Then
                    For i = 0 To m
                        '定义自变量
                        z1.Real = ValueData(0, i, 0) : z1.Imag = ValueData(0, i, 1)
                        '计算
                        z0 = 1 / z0.PluralTan(z1)
                        '记录数值
                        K(i, 0) = z0.Real : K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("Cot只接收1个参数", False) : Return False
                End If
            ' Coth, csc and csch use the same reciprocal approach, dividing 1 by PluralTanh,
            ' PluralSin and PluralSinh respectively.
            Case "coth"
                If arry.Length = 1 Then
                    For i = 0 To m
                        '定义自变量
                        z1.Real = ValueData(0, i, 0) : z1.Imag = ValueData(0, i, 1)
                        '计算
                        z0 = 1 / z0.PluralTanh(z1)
                        '记录数值
                        K(i, 0) = z0.Real : K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("Coth只接收1个参数", False) : Return False
                End If
            Case "cosh"
                If arry.Length = 1 Then
                    For i = 0 To m
                        '定义自变量
                        z1.Real = ValueData(0, i, 0) : z1.Imag = ValueData(0, i, 1)
                        '计算
                        z0 = z0.PluralCosh(z1)
                        '记录数值
                        K(i, 0) = z0.Real : K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("Cosh只接收1个参数", False) : Return False
                End If
            Case "csc"
                If arry.Length = 1 Then
                    For i = 0 To m
                        '定义自变量
                        z1.Real = ValueData(0, i, 0) : z1.Imag = ValueData(0, i, 1)
                        '计算
                        z0 = 1 / z0.PluralSin(z1)
                        '记录数值
                        K(i, 0) = z0.Real : K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("Csc只接收1个参数", False) : Return False
                End If
            Case "csch"
                If arry.Length = 1 Then
                    For i = 0 To m
                        '定义自变量
                        z1.Real = ValueData(0, i, 0) : z1.Imag = ValueData(0, i, 1)
                        '计算
                        z0 = 1 / z0.PluralSinh(z1)
                        '记录数值
                        K(i, 0) = z0.Real : K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("Csch只接收1个参数", False) : Return False
                End If
            ' The name cosintegral is served by PluralCi.
            Case "cosintegral"
                If arry.Length = 1 Then
                    For i = 0 To m
                        '定义自变量
                        z1.Real = ValueData(0, i, 0) : z1.Imag = ValueData(0, i, 1)
                        '计算
                        z0 = z0.PluralCi(z1)
                        '记录数值
                        K(i, 0) = z0.Real : K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("CosIntegral只接收1个参数", False) : Return False
                End If
            ' Coulomb wave F takes three or four arguments, read from ValueData slices 0 to 2 and,
            ' when present, slice 3.
            Case "coulombwavef"
                If arry.Length = 3 Then '1参数,2变元
                    ' With three arguments, Nothing is passed as the fourth, so its handling is
                    ' left to PluralCoulombWaveF and z4 is not loaded.
                    For i = 0 To m
                        '定义自变量
                        z1.Real = ValueData(0, i, 0) : z1.Imag = ValueData(0, i, 1) : z2.Real = ValueData(1, i, 0) : z2.Imag = ValueData(1, i, 1) : z3.Real = ValueData(2, i, 0) : z3.Imag = ValueData(2, i, 1)
                        '计算
                        z0 = z0.PluralCoulombWaveF(z1, z2, z3, Nothing)
                        '记录数值
                        K(i, 0) = z0.Real : K(i, 1) = z0.Imag
                    Next
                ElseIf arry.Length = 4 Then
                    ' With four arguments z4 is filled from slice 3; this case is the only one in
                    ' these three functions that reads z4.
                    For i = 0 To m
                        '定义自变量
                        z1.Real = ValueData(0, i, 0) : z1.Imag = ValueData(0, i, 1) : z2.Real = ValueData(1, i, 0) : z2.Imag = ValueData(1, i, 1) : z3.Real = ValueData(2, i, 0) : z3.Imag = ValueData(2, i, 1) : z4.Real = ValueData(3, i, 0) : z4.Imag = ValueData(3, i, 1)
                        '计算
                        z0 = z0.PluralCoulombWaveF(z1, z2, z3, z4)
                        '记录数值
                        K(i, 0) = z0.Real : K(i, 1) = z0.Imag
                    Next
                Else
                    ' As elsewhere, a count outside the accepted range returns False before any
                    ' point is computed.
                    DispContant("CoulombWaveF只接收3-4个参数", False) : Return False
                End If
            Case Else
                DispContant("无法识别的函数:" & comment, False) : Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Covers the d names: division and several special functions; dirichleteta and dirichletlambda
    ''' share PluralDirichlet and differ only in its Boolean flag.
    ''' </summary>
    Private Function Run_d(ByRef z1 As Plural, ByRef z2 As Plural, ByRef z3 As Plural, ByRef z4 As Plural, ByRef z0 As Plural, ByRef m As Int32, ByRef K(,) As Double, ByRef ValueData(,,) As Double, ByRef arry() As String, ByRef comment As String) As Boolean
        Select Case comment
            Case "div"
                If arry.Length = 2 Then
                    ' No Plural method is called here; the quotient comes from Plural's /
                    ' operator, so at point i the value from ValueData(0, i, *) is divided by the
                    ' value from ValueData(1, i, *).
                    For i = 0 To m
                        '定义自变量
                        z1.Real = ValueData(0, i, 0) : z1.Imag = ValueData(0, i, 1) : z2.Real = ValueData(1, i, 0) : z2.Imag = ValueData(1, i, 1)
                        '计算
                        z0 = z1 / z2
                        '记录数值
                        K(i, 0) = z0.Real : K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("Div只接收2个参数", False) : Return False
                End If
            ' The name digamma is served by PluralDiffGamma.
            Case "digamma"
                If arry.Length = 1 Then
                    For i = 0 To m
                        '定义自变量
                        z1.Real = ValueData(0, i, 0) : z1.Imag = ValueData(0, i, 1)
                        '计算
                        z0 = z0.PluralDiffGamma(z1)
                        '记录数值
                        K(i, 0) = z0.Real : K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("DiGamma只接收1个参数", False) : Return False
                End If
            Case "dawsonintegral"
                If arry.Length = 1 Then
                    For i = 0 To m
                        '定义自变量
                        z1.Real = ValueData(0, i, 0) : z1.Imag = ValueData(0, i, 1)
                        '计算
                        z0 = z0.PluralDawsonIntegral(z1)
                        '记录数值
                        K(i, 0) = z0.Real : K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("DawsonIntegral只接收1个参数", False) : Return False
                End If
            ' Passes False to PluralDirichlet; the dirichletlambda case passes True and is
            ' otherwise handled identically.
            Case "dirichleteta"
                If arry.Length = 1 Then
                    For i = 0 To m
                        '定义自变量
                        z1.Real = ValueData(0, i, 0) : z1.Imag = ValueData(0, i, 1)
                        '计算
                        z0 = z0.PluralDirichlet(z1, False)
                        '记录数值
                        K(i, 0) = z0.Real : K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("DirichletEta只接收1个参数", False) : Return False
                End If
            Case "doublefactorial"
                If arry.Length = 1 Then
                    For i = 0 To m
                        '定义自变量
                        z1.Real = ValueData(0, i, 0) : z1.Imag = ValueData(0, i, 1)
                        '计算
                        z0 = z0.PluralDoubleFactorial(z1)
                        '记录数值
                        K(i, 0) = z0.Real : K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("DoubleFactorial只接收1个参数", False) : Return False
                End If
            Case "dirichletlambda"
                If arry.Length = 1 Then
                    For i = 0 To m
                        '定义自变量
                        z1.Real = ValueData(0, i, 0) : z1.Imag = ValueData(0, i, 1)
                        '计算
                        z0 = z0.PluralDirichlet(z1, True)
                        '记录数值
                        K(i, 0) = z0.Real : K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("DirichletLambda只接收1个参数", False) : Return False
                End If
            Case "dilogarithmintegral"
                If arry.Length = 1 Then
                    ' This case calls the method on z1 itself with no argument, rather than
                    ' calling on z0 with z1 passed in, so the input point is the receiver.
                    For i = 0 To m
                        '定义自变量
                        z1.Real = ValueData(0, i, 0) : z1.Imag = ValueData(0, i, 1)
                        '计算
                        z0 = z1.PluralDilogarithmIntegral()
                        '记录数值
                        K(i, 0) = z0.Real : K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("DilogarithmIntegral只接收1个参数", False) : Return False
                End If
            Case Else
                DispContant("无法识别的函数:" & comment, False) : Return False
        End Select
        ' Every failure path has already returned False, so this line is reached only after a
        ' matched case has run its loop.
        Return True
    End Function

End Class
