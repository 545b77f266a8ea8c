' Evaluates complex-valued functions that the expression evaluator passes over by name, and writes
' the real and imaginary parts of each result into K. RunPluralFunction picks a handler by the
' name's first letter and switches off DispContant's own output while the handler runs. If the
' handler refuses, RunPluralFunction appends the recorded message to RichTextBox_express. Run_a
' covers the names that begin with "a". Each of its cases checks the argument count, copies each
' argument's two parts from ValueData into scratch Plural values, calls a Plural routine or
' operator, and copies the result into K. The display flag is put back in a Finally block, so
' later DispContant calls behave as they did before the call.
Imports MathSwordDraw.MathSword

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A function of complex arguments that the expression evaluator does not compute itself, at
    ''' the one point of ValueData (count arguments): handed by its first letter to Run_a .. Run_s,
    ''' the result in K(0, 0/1). False when refused; their message goes to the expression's box.
    ''' </summary>
    Friend Function RunPluralFunction(ByVal comment As String, ByVal count As Integer, ByRef ValueData(,,) As Double, ByRef K(,) As Double) As Boolean
        ' Scratch operands are allocated once here and passed ByRef to the chosen handler. The
        ' handler overwrites their Real and Imag before each use, so no operand value carries over
        ' from one call of RunPluralFunction to the next.
        Dim z1 As New Plural, z2 As New Plural, z3 As New Plural, z4 As New Plural, z0 As New Plural
        ' arry is sized but not filled here: its Length equals count, and handlers read that
        ' Length as the number of arguments. A count of 0 gives an empty array, which every Run_a
        ' case refuses. ok starts False, and shown keeps the caller's display setting so it can be
        ' restored and can decide whether a refusal is reported.
        Dim arry(count - 1) As String, ok As Boolean, shown As Boolean = IsDispConstant
        ' DispContant writes to the command box (its text change runs DoEvents, mid-expression): their
        ' message is taken from LastContant and shown in the expression's box instead
        IsDispConstant = False
        ' Cleared before the handler runs, so a message left over from an earlier call is not
        ' appended when this call fails without producing a message of its own.
        LastContant = ""
        Try
            ' Mid(comment, 1, 1) takes the first character, so an empty name yields an empty
            ' string and lands in Case Else. Letters with no handler here, such as n, o or q, also
            ' fall to Case Else. Every handler receives m = 0, so its loops touch only point 0 of
            ' ValueData and row 0 of K.
            Select Case Mid(comment, 1, 1)
                ' The handler matches the whole name again, so comment "acos" reaches Run_a and
                ' then its "acos" case. A name with a known first letter but an unknown body is
                ' refused by the handler's own Case Else.
                Case "a" : ok = Run_a(z1, z2, z3, z4, z0, 0, K, ValueData, arry, comment)
                Case "b" : ok = Run_b(z1, z2, z3, z4, z0, 0, K, ValueData, arry, comment)
                Case "c" : ok = Run_c(z1, z2, z3, z4, z0, 0, K, ValueData, arry, comment)
                Case "d" : ok = Run_d(z1, z2, z3, z4, z0, 0, K, ValueData, arry, comment)
                Case "e" : ok = Run_e(z1, z2, z3, z4, z0, 0, K, ValueData, arry, comment)
                Case "f" : ok = Run_f(z1, z2, z3, z4, z0, 0, K, ValueData, arry, comment)
                Case "g" : ok = Run_g(z1, z2, z3, z4, z0, 0, K, ValueData, arry, comment)
                Case "h" : ok = Run_h(z1, z2, z3, z4, z0, 0, K, ValueData, arry, comment)
                Case "i" : ok = Run_i(z1, z2, z3, z4, z0, 0, K, ValueData, arry, comment)
                Case "j" : ok = Run_j(z1, z2, z3, z4, z0, 0, K, ValueData, arry, comment)
                Case "k" : ok = Run_k(z1, z2, z3, z4, z0, 0, K, ValueData, arry, comment)
                Case "l" : ok = Run_l(z1, z2, z3, z4, z0, 0, K, ValueData, arry, comment)
                Case "m" : ok = Run_m(z1, z2, z3, z4, z0, 0, K, ValueData, arry, comment)
                Case "p" : ok = Run_p(z1, z2, z3, z4, z0, 0, K, ValueData, arry, comment)
                Case "r" : ok = Run_r(z1, z2, z3, z4, z0, 0, K, ValueData, arry, comment)
                Case "s" : ok = Run_s(z1, z2, z3, z4, z0, 0, K, ValueData, arry, comment)
                ' ok stays False on this path, so this message is reported the same way as a
                ' handler's refusal.
                Case Else : DispContant("无法识别的函数:" & comment, False)
            End Select
        Finally
            ' Runs even when a handler throws, so the caller's display setting is not left
            ' switched off. The exception still propagates, because there is no Catch, and the
            ' append below is then skipped.
            IsDispConstant = shown
        End Try
        ' Only refusals are reported, and only when display was on as this call began; with shown
        ' False the text stays in LastContant. For example, "abs" given two arguments returns
        ' False, and its count message is appended on a new line.
        If Not ok AndAlso shown AndAlso LastContant <> "" Then RichTextBox_express.AppendText(vbCrLf & LastContant)
        ' True only when a handler recognised the name, accepted the argument count and filled K.
        Return ok
    End Function

    ''' <summary>The last text given to DispContant, shown or not.</summary>
    Private LastContant As String = ""

    ''' <summary>
    ''' ValueData is indexed (argument, point, part), with part 0 real and part 1 imaginary, and K
    ''' is indexed (point, part). m is the last point index, and arry is used only for its Length as
    ''' the argument count. comment is the full name, checked against the lowercase cases below. z3
    ''' is used only by the three-argument functions, and z4 is not read here. The function returns
    ''' False with a message for a wrong count or an unknown name.
    ''' </summary>
    Private Function Run_a(ByRef z1 As Plural, ByRef z2 As Plural, ByRef z3 As Plural, ByRef z4 As Plural, ByRef z0 As Plural, ByRef m As Integer, ByRef K(,) As Double, ByRef ValueData(,,) As Double, ByRef arry() As String, ByRef comment As String) As Boolean
        Select Case comment
            Case "abs"
                ' Each case checks the count before reading ValueData, so a wrong count returns
                ' before any argument index beyond those supplied is read.
                If arry.Length = 1 Then
                    ' Only K(i, 0) is written in this case, so K(i, 1) keeps whatever the caller
                    ' left there. A purely real or purely imaginary input skips the square root:
                    ' -2+0i gives 2, and 0+5i gives 5 through the branch below.
                    For i = 0 To m
                        If ValueData(0, i, 1) = 0 Then
                            K(i, 0) = Math.Abs(ValueData(0, i, 0))
                        ElseIf ValueData(0, i, 0) = 0 Then
                            K(i, 0) = Math.Abs(ValueData(0, i, 1))
                        Else
                            ' General case, the modulus: for 3+4i this gives Sqrt(9 + 16) = 5.
                            K(i, 0) = Math.Sqrt(ValueData(0, i, 0) * ValueData(0, i, 0) + ValueData(0, i, 1) * ValueData(0, i, 1))
                        End If

                    Next
                Else
                    ' Refusals pass False to DispContant and return at once. With display switched
                    ' off by RunPluralFunction, this text is the one it can append to the
                    ' expression's box.
                    DispContant("Abs只接收1个参数", False)
                    Return False
                End If

            Case "add"
                If arry.Length = 2 Then
                    For i = 0 To m
                        z1.Real = ValueData(0, i, 0)
                        z1.Imag = ValueData(0, i, 1)
                        ' Both arguments are read at the same point index i. The second argument
                        ' always comes from ValueData row 1.
                        z2.Real = ValueData(1, i, 0)
                        z2.Imag = ValueData(1, i, 1)

                        ' Uses Plural's + operator. For example, (1+2i) + (3-1i) leaves K(i, 0) =
                        ' 4 and K(i, 1) = 1.
                        z0 = z1 + z2

                        K(i, 0) = z0.Real
                        K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("Add只接收2个参数", False)
                    Return False
                End If

            Case "acos"
                If arry.Length = 1 Then
                    For i = 0 To m
                        z1.Real = ValueData(0, i, 0)
                        z1.Imag = ValueData(0, i, 1)

                        ' z0 is both the object the routine is called on and the variable that
                        ' receives its result. The True flag is the only difference from acos2,
                        ' which passes False to the same routine.
                        z0 = z0.PluralAcos(z1, True)

                        K(i, 0) = z0.Real
                        K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("Acos只接收1个参数", False)
                    Return False
                End If

            Case "asin"
                If arry.Length = 1 Then
                    For i = 0 To m
                        z1.Real = ValueData(0, i, 0)
                        z1.Imag = ValueData(0, i, 1)

                        z0 = z0.PluralAsin(z1, True)

                        K(i, 0) = z0.Real
                        K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("Asin只接收1个参数", False)
                    Return False
                End If

            ' Every name ending in 2 in this handler passes False where its base name passes True,
            ' for example asin2 here and acot2 through PluralAtan(1 / z1, False).
            Case "asin2"
                If arry.Length = 1 Then
                    For i = 0 To m
                        z1.Real = ValueData(0, i, 0)
                        z1.Imag = ValueData(0, i, 1)

                        z0 = z0.PluralAsin(z1, False)

                        K(i, 0) = z0.Real
                        K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("Asin2只接收1个参数", False)
                    Return False
                End If

            ' The hyperbolic inverses follow the same copy, call and copy-back steps per point,
            ' through PluralAsinh here and PluralAtanh and PluralAcosh further down.
            Case "asinh"
                If arry.Length = 1 Then
                    For i = 0 To m
                        z1.Real = ValueData(0, i, 0)
                        z1.Imag = ValueData(0, i, 1)

                        z0 = z0.PluralAsinh(z1, True)

                        K(i, 0) = z0.Real
                        K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("Asinh只接收1个参数", False)
                    Return False
                End If

            Case "asinh2"
                If arry.Length = 1 Then
                    For i = 0 To m
                        z1.Real = ValueData(0, i, 0)
                        z1.Imag = ValueData(0, i, 1)

                        z0 = z0.PluralAsinh(z1, False)

                        K(i, 0) = z0.Real
                        K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("Asinh2只接收1个参数", False)
                    Return False
                End If

            Case "atan"
                If arry.Length = 1 Then
                    For i = 0 To m
                        z1.Real = ValueData(0, i, 0)
                        z1.Imag = ValueData(0, i, 1)

                        z0 = z0.PluralAtan(z1, True)

                        K(i, 0) = z0.Real
                        K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("Atan只接收1个参数", False)
                    Return False
                End If

            ' atan2 here takes a single argument and is the False form of PluralAtan, not the
            ' two-argument Math.Atan2. The arg case below is the one that uses Math.Atan2.
            Case "atan2"
                If arry.Length = 1 Then
                    For i = 0 To m
                        z1.Real = ValueData(0, i, 0)
                        z1.Imag = ValueData(0, i, 1)

                        z0 = z0.PluralAtan(z1, False)

                        K(i, 0) = z0.Real
                        K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("Atan2只接收1个参数", False)
                    Return False
                End If


            Case "atanh"
                If arry.Length = 1 Then
                    For i = 0 To m
                        z1.Real = ValueData(0, i, 0)
                        z1.Imag = ValueData(0, i, 1)

                        z0 = z0.PluralAtanh(z1, True)

                        K(i, 0) = z0.Real
                        K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("Atanh只接收1个参数", False)
                    Return False
                End If

            Case "atanh2"
                If arry.Length = 1 Then
                    For i = 0 To m
                        z1.Real = ValueData(0, i, 0)
                        z1.Imag = ValueData(0, i, 1)

                        z0 = z0.PluralAtanh(z1, False)

                        K(i, 0) = z0.Real
                        K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("Atanh2只接收1个参数", False)
                    Return False
                End If

            ' Listed away from acos, but Select Case compares by value, so where a case appears
            ' does not change which names reach it.
            Case "acos2"
                If arry.Length = 1 Then
                    For i = 0 To m
                        z1.Real = ValueData(0, i, 0)
                        z1.Imag = ValueData(0, i, 1)

                        z0 = z0.PluralAcos(z1, False)

                        K(i, 0) = z0.Real
                        K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("Acos2只接收1个参数", False)
                    Return False
                End If


            Case "acosh"
                If arry.Length = 1 Then
                    For i = 0 To m
                        z1.Real = ValueData(0, i, 0)
                        z1.Imag = ValueData(0, i, 1)

                        z0 = z0.PluralAcosh(z1, True)

                        K(i, 0) = z0.Real
                        K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("Acosh只接收1个参数", False)
                    Return False
                End If

            Case "acosh2"
                If arry.Length = 1 Then
                    For i = 0 To m
                        z1.Real = ValueData(0, i, 0)
                        z1.Imag = ValueData(0, i, 1)

                        z0 = z0.PluralAcosh(z1, False)

                        K(i, 0) = z0.Real
                        K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("Acosh2只接收1个参数", False)
                    Return False
                End If

            ' The inverse is computed as PluralAtan of 1 / z1. At exactly 0+0i the reciprocal is
            ' skipped and only K(i, 0) = 0.5 * π ≈ 1.5708 is written; K(i, 1) keeps its earlier
            ' content.
            Case "acot"
                If arry.Length = 1 Then
                    For i = 0 To m
                        z1.Real = ValueData(0, i, 0)
                        z1.Imag = ValueData(0, i, 1)

                        If z1.Real = 0 And z1.Imag = 0 Then
                            K(i, 0) = 0.5 * Math.PI
                        Else
                            ' 1 / z1 uses Plural's division operator with a Double on the left.
                            z0 = z0.PluralAtan(1 / z1, True)

                            K(i, 0) = z0.Real
                            K(i, 1) = z0.Imag
                        End If

                    Next
                Else
                    DispContant("Acot只接收1个参数", False)
                    Return False
                End If

            Case "acot2"
                If arry.Length = 1 Then
                    For i = 0 To m
                        z1.Real = ValueData(0, i, 0)
                        z1.Imag = ValueData(0, i, 1)

                        If z1.Real = 0 And z1.Imag = 0 Then
                            K(i, 0) = 0.5 * Math.PI
                        Else
                            z0 = z0.PluralAtan(1 / z1, False)

                            K(i, 0) = z0.Real
                            K(i, 1) = z0.Imag
                        End If
                    Next
                Else
                    DispContant("Acot2只接收1个参数", False)
                    Return False
                End If


            ' Same zero handling as acot, but through PluralAtanh on the reciprocal. Here 0+0i
            ' gives +π/2.
            Case "acoth"
                If arry.Length = 1 Then
                    For i = 0 To m
                        z1.Real = ValueData(0, i, 0)
                        z1.Imag = ValueData(0, i, 1)

                        If z1.Real = 0 And z1.Imag = 0 Then
                            K(i, 0) = 0.5 * Math.PI
                        Else
                            z0 = z0.PluralAtanh(1 / z1, True)

                            K(i, 0) = z0.Real
                            K(i, 1) = z0.Imag
                        End If
                    Next
                Else
                    DispContant("Acoth只接收1个参数", False)
                    Return False
                End If

            Case "acoth2"
                If arry.Length = 1 Then
                    For i = 0 To m
                        z1.Real = ValueData(0, i, 0)
                        z1.Imag = ValueData(0, i, 1)

                        If z1.Real = 0 And z1.Imag = 0 Then
                            ' acoth2 writes -0.5 * π ≈ -1.5708 for 0+0i, the opposite sign of
                            ' acoth above. This is the one pair that differs other than by the
                            ' flag.
                            K(i, 0) = -0.5 * Math.PI
                        Else
                            z0 = z0.PluralAtanh(1 / z1, False)

                            K(i, 0) = z0.Real
                            K(i, 1) = z0.Imag
                        End If
                    Next
                Else
                    DispContant("Acoth2只接收1个参数", False)
                    Return False
                End If

            ' Unlike the acot and acoth cases, asec, asech, acsc and acsch have no zero check. A
            ' 0+0i argument goes straight into Plural's division.
            Case "asec"
                If arry.Length = 1 Then
                    For i = 0 To m
                        z1.Real = ValueData(0, i, 0)
                        z1.Imag = ValueData(0, i, 1)

                        z0 = z0.PluralAcos(1 / z1, True)

                        K(i, 0) = z0.Real
                        K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("Asec只接收1个参数", False)
                    Return False
                End If
            Case "asec2"
                If arry.Length = 1 Then
                    For i = 0 To m
                        z1.Real = ValueData(0, i, 0)
                        z1.Imag = ValueData(0, i, 1)

                        z0 = z0.PluralAcos(1 / z1, False)

                        K(i, 0) = z0.Real
                        K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("Asec2只接收1个参数", False)
                    Return False
                End If

            Case "asech"
                If arry.Length = 1 Then
                    For i = 0 To m
                        z1.Real = ValueData(0, i, 0)
                        z1.Imag = ValueData(0, i, 1)

                        ' asech and asech2 use PluralAcosh on the reciprocal, the same way asec
                        ' uses PluralAcos.
                        z0 = z0.PluralAcosh(1 / z1, True)

                        K(i, 0) = z0.Real
                        K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("Asech只接收1个参数", False)
                    Return False
                End If

            Case "asech2"
                If arry.Length = 1 Then
                    For i = 0 To m
                        z1.Real = ValueData(0, i, 0)
                        z1.Imag = ValueData(0, i, 1)

                        z0 = z0.PluralAcosh(1 / z1, False)

                        K(i, 0) = z0.Real
                        K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("Asech2只接收1个参数", False)
                    Return False
                End If

            Case "acsc"
                If arry.Length = 1 Then
                    For i = 0 To m
                        z1.Real = ValueData(0, i, 0)
                        z1.Imag = ValueData(0, i, 1)

                        ' acsc uses PluralAsin on the reciprocal, and acsch below does the same
                        ' with PluralAsinh.
                        z0 = z0.PluralAsin(1 / z1, True)

                        K(i, 0) = z0.Real
                        K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("Acsc只接收1个参数", False)
                    Return False
                End If

            Case "acsc2"
                If arry.Length = 1 Then
                    For i = 0 To m
                        z1.Real = ValueData(0, i, 0)
                        z1.Imag = ValueData(0, i, 1)

                        z0 = z0.PluralAsin(1 / z1, False)

                        K(i, 0) = z0.Real
                        K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("Acsc2只接收1个参数", False)
                    Return False
                End If

            Case "acsch"
                If arry.Length = 1 Then
                    For i = 0 To m
                        z1.Real = ValueData(0, i, 0)
                        z1.Imag = ValueData(0, i, 1)

                        z0 = z0.PluralAsinh(1 / z1, True)

                        K(i, 0) = z0.Real
                        K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("Acsch只接收1个参数", False)
                    Return False
                End If

            Case "acsch2"
                If arry.Length = 1 Then
                    For i = 0 To m
                        z1.Real = ValueData(0, i, 0)
                        z1.Imag = ValueData(0, i, 1)

                        z0 = z0.PluralAsinh(1 / z1, False)

                        K(i, 0) = z0.Real
                        K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("Acsch2只接收1个参数", False)
                    Return False
                End If

            ' Math.Atan2(imag, real) returns an angle between -π and π. For example, -1+0i gives
            ' π, 0+1i gives π/2, and 0+0i gives 0. As with abs, only K(i, 0) is written.
            Case "arg"
                If arry.Length = 1 Then
                    For i = 0 To m
                        K(i, 0) = Math.Atan2(ValueData(0, i, 1), ValueData(0, i, 0))
                    Next
                Else
                    DispContant("Arg只接收1个参数", False)
                    Return False
                End If

            ' The four Airy cases take one argument and differ only in which Plural routine they
            ' call.
            Case "airyai"
                If arry.Length = 1 Then
                    For i = 0 To m
                        z1.Real = ValueData(0, i, 0)
                        z1.Imag = ValueData(0, i, 1)

                        z0 = z0.PluralAiryAi(z1)

                        K(i, 0) = z0.Real
                        K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("AiryAi只接收1个参数", False)
                    Return False
                End If

            Case "airybi"
                If arry.Length = 1 Then
                    For i = 0 To m
                        z1.Real = ValueData(0, i, 0)
                        z1.Imag = ValueData(0, i, 1)

                        z0 = z0.PluralAiryBi(z1)

                        K(i, 0) = z0.Real
                        K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("AiryBi只接收1个参数", False)
                    Return False
                End If

            Case "airyaiderivative"
                If arry.Length = 1 Then
                    For i = 0 To m
                        z1.Real = ValueData(0, i, 0)
                        z1.Imag = ValueData(0, i, 1)

                        z0 = z0.PluralAiryAiDerivative(z1)

                        K(i, 0) = z0.Real
                        K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("AiryAiDerivative只接收1个参数", False)
                    Return False
                End If

            Case "airybiderivative"
                If arry.Length = 1 Then
                    For i = 0 To m
                        z1.Real = ValueData(0, i, 0)
                        z1.Imag = ValueData(0, i, 1)

                        z0 = z0.PluralAiryBiDerivative(z1)

                        K(i, 0) = z0.Real
                        K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("AiryBiDerivative只接收1个参数", False)
                    Return False
                End If

            ' Accepts two or three arguments. With two, a fixed third argument of 1000+0i is
            ' supplied, so AngerE(a, b) gives the same result as AngerE(a, b, 1000).
            Case "angere"
                If arry.Length = 2 Then
                    For i = 0 To m
                        z1.Real = ValueData(0, i, 0)
                        z1.Imag = ValueData(0, i, 1)
                        z2.Real = ValueData(1, i, 0)
                        z2.Imag = ValueData(1, i, 1)
                        z3.Real = 1000
                        z3.Imag = 0

                        z0 = z0.PluralAngerE(z1, z2, z3)

                        K(i, 0) = z0.Real
                        K(i, 1) = z0.Imag
                    Next
                ElseIf arry.Length = 3 Then
                    For i = 0 To m
                        z1.Real = ValueData(0, i, 0)
                        z1.Imag = ValueData(0, i, 1)
                        z2.Real = ValueData(1, i, 0)
                        z2.Imag = ValueData(1, i, 1)
                        z3.Real = ValueData(2, i, 0)
                        z3.Imag = ValueData(2, i, 1)

                        z0 = z0.PluralAngerE(z1, z2, z3)

                        K(i, 0) = z0.Real
                        K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("AngerE只接收2-3个参数", False)
                    Return False
                End If

            ' Same layout as angere, but the default third argument is 8000+0i, not 1000.
            Case "angerj"
                If arry.Length = 2 Then
                    For i = 0 To m
                        z1.Real = ValueData(0, i, 0)
                        z1.Imag = ValueData(0, i, 1)
                        z2.Real = ValueData(1, i, 0)
                        z2.Imag = ValueData(1, i, 1)
                        z3.Real = 8000
                        z3.Imag = 0

                        z0 = z0.PluralAngerJ(z1, z2, z3)

                        K(i, 0) = z0.Real
                        K(i, 1) = z0.Imag
                    Next
                ElseIf arry.Length = 3 Then
                    For i = 0 To m
                        z1.Real = ValueData(0, i, 0)
                        z1.Imag = ValueData(0, i, 1)
                        z2.Real = ValueData(1, i, 0)
                        z2.Imag = ValueData(1, i, 1)
                        z3.Real = ValueData(2, i, 0)
                        z3.Imag = ValueData(2, i, 1)

                        z0 = z0.PluralAngerJ(z1, z2, z3)

                        K(i, 0) = z0.Real
                        K(i, 1) = z0.Imag
                    Next
                Else
                    DispContant("AngerJ只接收2-3个参数", False)
                    Return False
                End If


            ' Reached by a name that starts with "a" but matches no case above, such as "asinx".
            ' The message repeats the name as it was given.
            Case Else
                DispContant("无法识别的函数:" & comment, False)
                Return False
        End Select

        ' Reached only when a case matched and its loop completed, with K filled for points 0 to
        ' m.
        Return True

    End Function

End Class
