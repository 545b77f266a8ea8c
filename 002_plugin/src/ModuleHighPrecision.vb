' Wraps two kinds of numeric handles, a high-precision decimal number (ClassHPNumber) and an exact
' fraction (ClassFraction), whose arithmetic is done by the hp_ and fraction_ functions brought in
' from ModuleFun. Each value lives behind an IntPtr handle. Constructors parse text or integers
' into base-10^7 limbs, least significant first, and pass them to a create call. Operators and
' module functions pass handles plus a FractionFun_E code and wrap the handle they get back, and
' ToString reads attributes and limbs back into text. The field precisionNum_, counted in
' seven-digit limbs, is shared by every HP operation and by HP parsing, so HpSetPrecision only
' affects calls made after it. Every result and every temporary owns its handle until Dispose
' frees it through api_FreeHandle.
Imports plugin.ModuleFun

Public Module ModuleHighPrecision

    ''' <summary>
    ''' Working precision in seven-digit limbs, not decimal digits, so the default of 30 allows 210
    ''' digits. Every HP call reads it, and ClassHPNumber.Create uses it to truncate long input.
    ''' </summary>
    Private precisionNum_ As Integer = 30

    ''' <summary>
    ''' Operation selectors handed to hp_Fun1, hp_Fun2 and fraction_fun as integers. The first nine
    ''' members take the implicit values 0 to 8, so inserting a member among them would shift the
    ''' codes the called functions receive. The later groups are pinned with explicit values.
    ''' </summary>
    Public Enum FractionFun_E As Integer
        Add_E
        Sub_E
        Mul_E
        Div_E
        Mod_E
        GCD_E
        LCM_E
        Quotient_E
        Compare_E

        Pow_E = 21

        Not_E = 41
        Abs_E = 42
        Inverse_E = 43
        Copy_E = 44
        SelfAdd_E = 45
        InvSum_E = 46
        Numerator_E = 47
        Denominator_E = 48
        Sqrt_E = 49
        Log_E = 50

        Sin_E = 51
        Cos_E = 52
        Tan_E = 53
        Cot_E = 54
        ArcSin_E = 55
        ArcCos_E = 56
        ArcTan_E = 57
        ArcCot_E = 58
        Exp_E = 59

        Pow2_E = 60

        Sinh_E = 61
        Cosh_E = 62
        Tanh_E = 63
        Coth_E = 64
        ASinh_E = 65
        ACosh_E = 66
        ATanh_E = 67
        ACoth_E = 68

        ToInt_E = 69

        Rand_E = 70

        IsPrime_E = 71
        Combination_E = 72
        Stirling_E = 73
        Stirling2_E = 74

        Gamma_E = 75

        ConstantPi_E = 200
        EulerNumber_E = 201
        CatalanNumber_E = 202
        PellNumber_E = 203
        LucasNumber_E = 204
        JacobsthalNumber_E = 205
        ConstantApery_E = 206
        ConstantGlaishe_E = 207
        ConstantDelian_E = 208
        ConstantCatalan_E = 209
        ConstantEuler_E = 210
        ConstantGoldenRatio_E = 211
        ConstantE_E = 212
        ConstantSilver_E = 213
        ConstantSoldner_E = 214
        ConstantTribonacci_E = 215

        FibonacciNumber_E = 216


        Factorial_E = 250
        Nothing_E = 255

    End Enum


    ''' <summary>
    ''' Converts a digit count to limbs with CInt, which rounds to nearest with ties to even rather
    ''' than rounding up, then clamps the result to at least one limb. Example: n = 100 gives
    ''' CInt(14.29) = 14 limbs, or 98 digits; n = 3 gives CInt(0.43) = 0, which is raised to 1.
    ''' </summary>
    Public Sub HpSetPrecision(n As Integer)
        Dim i = CInt(n / 7)
        If i < 1 Then i = 1
        precisionNum_ = i
    End Sub

    ''' <summary>
    ''' Every one-argument HP wrapper below has this shape. The input handle, an operation code and
    ''' the current precisionNum_ go to hp_Fun1, and a fresh ClassHPNumber adopts the returned
    ''' handle; the caller must Dispose that instance. The input is not released.
    ''' </summary>
    Public Function HPSqrt(x As ClassHPNumber) As ClassHPNumber
        Dim res As New ClassHPNumber
        res.SetPtr(hp_Fun1(x.GetPtr, FractionFun_E.Sqrt_E, precisionNum_))
        Return res
    End Function

    Public Function HPLog(x As ClassHPNumber) As ClassHPNumber
        Dim res As New ClassHPNumber
        res.SetPtr(hp_Fun1(x.GetPtr, FractionFun_E.Log_E, precisionNum_))
        Return res
    End Function

    ''' <summary>
    ''' The wrappers from here to HPACoth differ from HPSqrt only in the operation code they pass.
    ''' How each code handles its domain is left to hp_Fun1.
    ''' </summary>
    Public Function HPSin(x As ClassHPNumber) As ClassHPNumber
        Dim res As New ClassHPNumber
        res.SetPtr(hp_Fun1(x.GetPtr, FractionFun_E.Sin_E, precisionNum_))
        Return res
    End Function

    Public Function HPCos(x As ClassHPNumber) As ClassHPNumber
        Dim res As New ClassHPNumber
        res.SetPtr(hp_Fun1(x.GetPtr, FractionFun_E.Cos_E, precisionNum_))
        Return res
    End Function

    Public Function HPTan(x As ClassHPNumber) As ClassHPNumber
        Dim res As New ClassHPNumber
        res.SetPtr(hp_Fun1(x.GetPtr, FractionFun_E.Tan_E, precisionNum_))
        Return res
    End Function

    Public Function HPCot(x As ClassHPNumber) As ClassHPNumber
        Dim res As New ClassHPNumber
        res.SetPtr(hp_Fun1(x.GetPtr, FractionFun_E.Cot_E, precisionNum_))
        Return res
    End Function

    Public Function HPASin(x As ClassHPNumber) As ClassHPNumber
        Dim res As New ClassHPNumber
        res.SetPtr(hp_Fun1(x.GetPtr, FractionFun_E.ArcSin_E, precisionNum_))
        Return res
    End Function

    Public Function HPACos(x As ClassHPNumber) As ClassHPNumber
        Dim res As New ClassHPNumber
        res.SetPtr(hp_Fun1(x.GetPtr, FractionFun_E.ArcCos_E, precisionNum_))
        Return res
    End Function

    Public Function HPATan(x As ClassHPNumber) As ClassHPNumber
        Dim res As New ClassHPNumber
        res.SetPtr(hp_Fun1(x.GetPtr, FractionFun_E.ArcTan_E, precisionNum_))
        Return res
    End Function

    Public Function HPACot(x As ClassHPNumber) As ClassHPNumber
        Dim res As New ClassHPNumber
        res.SetPtr(hp_Fun1(x.GetPtr, FractionFun_E.ArcCot_E, precisionNum_))
        Return res
    End Function

    Public Function HPExp(x As ClassHPNumber) As ClassHPNumber
        Dim res As New ClassHPNumber
        res.SetPtr(hp_Fun1(x.GetPtr, FractionFun_E.Exp_E, precisionNum_))
        Return res
    End Function

    Public Function HPAbs(x As ClassHPNumber) As ClassHPNumber
        Dim res As New ClassHPNumber
        res.SetPtr(hp_Fun1(x.GetPtr, FractionFun_E.Abs_E, precisionNum_))
        Return res
    End Function


    ''' <summary>
    ''' Hyperbolic functions and their inverses, codes 61 to 68, use the same one-argument path.
    ''' </summary>
    Public Function HPSinh(x As ClassHPNumber) As ClassHPNumber
        Dim res As New ClassHPNumber
        res.SetPtr(hp_Fun1(x.GetPtr, FractionFun_E.Sinh_E, precisionNum_))
        Return res
    End Function

    Public Function HPCosh(x As ClassHPNumber) As ClassHPNumber
        Dim res As New ClassHPNumber
        res.SetPtr(hp_Fun1(x.GetPtr, FractionFun_E.Cosh_E, precisionNum_))
        Return res
    End Function

    Public Function HPTanh(x As ClassHPNumber) As ClassHPNumber
        Dim res As New ClassHPNumber
        res.SetPtr(hp_Fun1(x.GetPtr, FractionFun_E.Tanh_E, precisionNum_))
        Return res
    End Function

    Public Function HPCoth(x As ClassHPNumber) As ClassHPNumber
        Dim res As New ClassHPNumber
        res.SetPtr(hp_Fun1(x.GetPtr, FractionFun_E.Coth_E, precisionNum_))
        Return res
    End Function

    Public Function HPASinh(x As ClassHPNumber) As ClassHPNumber
        Dim res As New ClassHPNumber
        res.SetPtr(hp_Fun1(x.GetPtr, FractionFun_E.ASinh_E, precisionNum_))
        Return res
    End Function

    Public Function HPACosh(x As ClassHPNumber) As ClassHPNumber
        Dim res As New ClassHPNumber
        res.SetPtr(hp_Fun1(x.GetPtr, FractionFun_E.ACosh_E, precisionNum_))
        Return res
    End Function

    Public Function HPATanh(x As ClassHPNumber) As ClassHPNumber
        Dim res As New ClassHPNumber
        res.SetPtr(hp_Fun1(x.GetPtr, FractionFun_E.ATanh_E, precisionNum_))
        Return res
    End Function

    Public Function HPACoth(x As ClassHPNumber) As ClassHPNumber
        Dim res As New ClassHPNumber
        res.SetPtr(hp_Fun1(x.GetPtr, FractionFun_E.ACoth_E, precisionNum_))
        Return res
    End Function

    ''' <summary>
    ''' Uses the ToInt_E code, but the result stays a ClassHPNumber handle rather than a .NET
    ''' integer.
    ''' </summary>
    Public Function HPToInt(x As ClassHPNumber) As ClassHPNumber
        Dim res As New ClassHPNumber
        res.SetPtr(hp_Fun1(x.GetPtr, FractionFun_E.ToInt_E, precisionNum_))
        Return res
    End Function

    ''' <summary>
    ''' Sends Not_E, the same code the unary minus operator of ClassHPNumber sends, so HPNot(x) and
    ''' -x request the same operation.
    ''' </summary>
    Public Function HPNot(x As ClassHPNumber) As ClassHPNumber
        Dim res As New ClassHPNumber
        res.SetPtr(hp_Fun1(x.GetPtr, FractionFun_E.Not_E, precisionNum_))
        Return res
    End Function

    ''' <summary>
    ''' hp_CompareZero returns one of three values. These three tests read 2 as positive, 0 as
    ''' negative and 1 as zero, which matches how the class's &gt; and &lt; operators read
    ''' hp_Compare.
    ''' </summary>
    Public Function HPIsPositive(x As ClassHPNumber) As Boolean
        Return hp_CompareZero(x.GetPtr) = 2
    End Function

    Public Function HPIsNegative(x As ClassHPNumber) As Boolean
        Return hp_CompareZero(x.GetPtr) = 0
    End Function

    Public Function HPIsZero(x As ClassHPNumber) As Boolean
        Return hp_CompareZero(x.GetPtr) = 1
    End Function

    ''' <summary>
    ''' Passes v as both integer arguments with SelfAdd_E. No new ClassFraction is made and the
    ''' call's return value is not kept, so any change lands on the object behind x's handle.
    ''' </summary>
    Public Sub FractionSelfAdd(ByRef x As ClassFraction, v As Int64)
        fraction_fun(x.Ptr, v, v, FractionFun_E.SelfAdd_E)
    End Sub

    ''' <summary>
    ''' Hands the first element by reference together with the count to fraction_InvSum, so the
    ''' array is read as one contiguous block of Int64 values. The array must hold at least one
    ''' element, because x(0) is indexed.
    ''' </summary>
    Public Function FractionInvSum(ByRef x() As Int64) As ClassFraction
        Dim res As New ClassFraction
        res.SetPtr(fraction_InvSum(x(0), x.Length))
        Return res
    End Function

    ''' <summary>
    ''' Widens each Integer into a new Int64 array so that the Int64 overload can pass a contiguous
    ''' 64-bit block.
    ''' </summary>
    Public Function FractionInvSum(ByRef x() As Integer) As ClassFraction
        Dim dat(x.Length - 1) As Int64
        For i = 0 To dat.Length - 1
            dat(i) = x(i)
        Next
        Return FractionInvSum(dat)
    End Function

    ''' <summary>
    ''' CLng rounds each Double to the nearest whole number, with halves going to the even
    ''' neighbour, before the Int64 overload runs. For example, 2.5 becomes 2 and 3.5 becomes 4.
    ''' </summary>
    Public Function FractionInvSum(ByRef x() As Double) As ClassFraction
        Dim dat(x.Length - 1) As Int64
        For i = 0 To dat.Length - 1
            dat(i) = CLng(x(i))
        Next
        Return FractionInvSum(dat)
    End Function

    ''' <summary>
    ''' No input handle is needed here, so IntPtr.Zero is passed and the two integers carry the
    ''' arguments. The result is typed As Object, so callers must cast it to ClassFraction to use
    ''' its members.
    ''' </summary>
    Public Function FractionFactorial(x As Int64, y As Int64) As Object
        Dim res As New ClassFraction
        res.SetPtr(fraction_fun(IntPtr.Zero, x, y, FractionFun_E.Factorial_E))
        Return res
    End Function

    ''' <summary>
    ''' Unary fraction operations pass zeros for the two integer arguments they do not use.
    ''' </summary>
    Public Function FractionAbs(ByRef x As ClassFraction) As ClassFraction
        Dim res As New ClassFraction
        res.SetPtr(fraction_fun(x.Ptr, 0, 0, FractionFun_E.Abs_E))
        Return res
    End Function

    ''' <summary>
    ''' The binary fraction wrappers pass True as the last argument of fraction_fun2, the same value
    ''' every ClassFraction operator passes.
    ''' </summary>
    Public Function FractionMod(ByRef x As ClassFraction, ByRef y As ClassFraction) As ClassFraction
        Dim res As New ClassFraction
        res.SetPtr(fraction_fun2(x.Ptr, y.Ptr, FractionFun_E.Mod_E, True))
        Return res
    End Function

    Public Function FractionQuotient(ByRef x As ClassFraction, ByRef y As ClassFraction) As ClassFraction
        Dim res As New ClassFraction
        res.SetPtr(fraction_fun2(x.Ptr, y.Ptr, FractionFun_E.Quotient_E, True))
        Return res
    End Function

    Public Function FractionGCD(ByRef x As ClassFraction, ByRef y As ClassFraction) As ClassFraction
        Dim res As New ClassFraction
        res.SetPtr(fraction_fun2(x.Ptr, y.Ptr, FractionFun_E.GCD_E, True))
        Return res
    End Function

    Public Function FractionLCM(ByRef x As ClassFraction, ByRef y As ClassFraction) As ClassFraction
        Dim res As New ClassFraction
        res.SetPtr(fraction_fun2(x.Ptr, y.Ptr, FractionFun_E.LCM_E, True))
        Return res
    End Function

    Public Function FractionInverse(ByRef x As ClassFraction) As ClassFraction
        Dim res As New ClassFraction
        res.SetPtr(fraction_fun(x.Ptr, 0, 0, FractionFun_E.Inverse_E))
        Return res
    End Function

    ''' <summary>
    ''' Renders a fraction as decimal text of at most np significant digits. fraction_attribute
    ''' fills the Int32 array: slot 0 flags infinity and slot 1 the sign, and infinities return
    ''' early as inf or -inf. Otherwise fraction_ToFloat fills seven-digit limbs, most significant
    ''' first, sets cnt to the number of limbs written and returns the exponent in limbs, which is
    ''' multiplied by 7 to give a power of ten.
    ''' </summary>
    Public Function FractionToFloat(ByRef x As ClassFraction, Optional np As Integer = 100) As String
        Dim attr(4) As Int32
        fraction_attribute(x.Ptr, attr(0))
        If attr(0) Then
            If attr(1) Then
                Return "-inf"
            Else
                Return "inf"
            End If
        End If
        ' A digit count of zero or less falls back to the default of 100.
        If np < 1 Then
            np = 100
        End If
        ' Limbs to request: one extra when np is an exact multiple of 7, two extra otherwise, so
        ' more digits than np are fetched and the surplus is cut below. Example: np = 100 gives
        ' CInt(14.29) = 14, and 98 is not 100, so n = 16; np = 70 gives 10 + 1 = 11.
        Dim n = CInt(np / 7)
        If n * 7 = np Then
            n += 1
        Else
            n += 2
        End If
        ' After ReDim the buffer has n + 1 slots. Its first element is passed by reference so that
        ' the callee writes into the whole array.
        Dim dat(0) As Int64
        ReDim dat(n)
        Dim cnt As Integer = 0
        Dim e As Integer = fraction_ToFloat(x.Ptr, dat(0), cnt, n) * 7
        ' cnt becomes the index of the last limb written.
        cnt -= 1
        Dim sb As New Text.StringBuilder
        ' Only the leading limb is left unpadded. Every later limb is zero-filled to seven
        ' characters so that its place value is kept.
        sb.Append(dat(0).ToString)
        For i = 1 To cnt
            Dim s = dat(i).ToString
            If s.Length < 7 Then
                sb.Append(StrDup(7 - s.Length, "0"))
            End If
            sb.Append(s)
        Next
        Dim r = sb.ToString
        ' Excess digits are dropped from the right and the exponent rises by their count. The
        ' scale of the value is unchanged and its precision is capped at np digits, with the tail
        ' cut rather than rounded.
        If r.Length > np Then
            e += r.Length - np
            r = Mid(r, 1, np)
        End If
        ' Trailing zeros move into the exponent only while the exponent is nonzero, and stripping
        ' stops once it reaches 0, so zeros that belong to an integer stay. Example: r = 1200 with
        ' e = -2 strips to 120 with e = -1, then to 12 with e = 0, and the loop ends.
        If e Then
            While r.EndsWith("0")
                r = Mid(r, 1, r.Length - 1)
                e += 1
                If e = 0 Then Exit While
            End While
        End If
        ' A single digit gets the exponent as a suffix; for example, 5 with e = 3 gives 5E3.
        If r.Length = 1 Then
            If e Then
                r = r + "E" + e.ToString
            End If
        ElseIf e Then
            ' Scientific form is used when the exponent is positive or when the point would fall
            ' to the left of the first digit, and e is rebased to the first digit. Example: r =
            ' 12345 with e = -7 gives 5 - 7 < 0, so e becomes -3 and the text is 1.2345E-3.
            If e > 0 Or r.Length + e < 0 Then
                e += r.Length - 1
                r = Mid(r, 1, 1) + "." + Mid(r, 2, r.Length - 1) + "E" + e.ToString
            ElseIf r.Length + e = 0 Then
                ' The point falls just before the first digit: r = 12345 with e = -5 gives
                ' 0.12345.
                r = "0." + r
            Else
                ' Otherwise the point goes inside the digits: r = 12345 with e = -2 gives 123.45.
                r = Mid(r, 1, r.Length + e) + "." + Mid(r, r.Length + e + 1, -e)
            End If
        End If
        Return r
    End Function

    ''' <summary>
    ''' Holds one handle to a high-precision decimal value. The default constructor leaves the
    ''' handle zero, and the Double and String constructors parse text into limbs through Create.
    ''' Every operator returns a new instance that owns a fresh handle, so each result must be
    ''' disposed separately.
    ''' </summary>
    Public Class ClassHPNumber

        Private ptr_ As IntPtr = IntPtr.Zero

        Public Function GetPtr() As IntPtr
            Return ptr_
        End Function

        ''' <summary>
        ''' Replaces the handle without releasing the previous one. It is meant for an instance that
        ''' does not hold a handle yet, which is how the module functions use it right after New.
        ''' </summary>
        Public Sub SetPtr(h As IntPtr)
            ptr_ = h
        End Sub

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Formats with the invariant culture so the decimal separator is a period, which Create
        ''' splits on. Double.ToString may produce exponent notation such as 1E+20; Create splits
        ''' that on E and converts the +20 part with CInt.
        ''' </summary>
        Public Sub New(v As Double)
            Dim s = v.ToString(Globalization.CultureInfo.InvariantCulture)
            Create(s)
        End Sub

        ''' <summary>
        ''' Upper-casing lets Create's split on E recognise a lowercase e. Only the local copy is
        ''' changed, not the caller's string.
        ''' </summary>
        Public Sub New(ByRef s As String)
            Dim s2 = s.ToUpper
            Create(s2)
        End Sub

        ''' <summary>
        ''' Parses text of the form [-]digits[.digits][E[+|-]digits] into base-10^7 limbs plus an
        ''' exponent counted in limbs. Fraction digits are padded to a multiple of 7 and folded into
        ''' the integer part, and zeros are then appended until the exponent is a multiple of 7.
        ''' Example: 12.5E3 gives mantissa 12, fraction 5000000 and e = -4. Three more zeros make e
        ''' = -7, so s = 00125000000000, the limbs are {0, 12500} and the limb exponent is -1, which
        ''' is 12500.
        ''' </summary>
        Private Sub Create(ByRef s As String)
            Dim a = s.Split("E"c)
            Dim b = a(0).Split("."c)
            Dim e = 0
            If a.Count = 2 Then
                e = CInt(a(1))
            End If
            If b.Count = 2 Then
                ' Right-padding the fraction with zeros keeps its value while making its length a
                ' whole number of limbs.
                Dim c = b(1).Length Mod 7
                If c <> 0 Then
                    b(1) += StrDup(7 - c, "0"c)
                End If
                ' Moving the fraction digits into the integer part is balanced by lowering the
                ' decimal exponent by their count.
                e -= b(1).Length
                b(0) += b(1)
            End If
            ' A positive exponent not divisible by 7 is reduced by its remainder, and that many
            ' zeros are appended. This multiplies the mantissa by the same power of ten that was
            ' taken from the exponent.
            If e > 0 Then
                Dim x = e Mod 7
                If x <> 0 Then
                    b(0) += StrDup(x, "0"c)
                    e -= x
                End If
            ElseIf e < 0 Then
                Dim x = -e Mod 7
                If x <> 0 Then
                    x = 7 - x
                    b(0) += StrDup(x, "0"c)
                    e -= x
                End If
            End If
            ' e is now an exact multiple of 7, so this division gives the exponent in limbs with
            ' no rounding.
            e = CInt(e / 7)
            s = b(0)
            ' The sign is split off before padding so the minus never lands inside a
            ' seven-character slice. It is passed to hp_CreateByValue2 as a byte.
            Dim neg = s.StartsWith("-")
            If neg Then
                s = Mid(s, 2, s.Length - 1)
            End If
            Dim n = Len(s) Mod 7
            If n <> 0 Then
                s = StrDup(7 - n, "0") + s
            End If
            n = s.Length \ 7
            ' Input longer than the working precision keeps only its leading precisionNum_ limbs.
            ' Each dropped limb raises the limb exponent by one, so the scale is preserved and the
            ' tail is cut without rounding.
            If n > precisionNum_ Then
                e += n - precisionNum_
                s = s.Substring(0, precisionNum_ * 7)
            End If
            n = (s.Length \ 7) - 1
            Dim x2(n) As Int64
            ' Slices are read left to right but stored from the top index down, which puts the
            ' least significant limb at index 0.
            For i = 0 To n
                x2(n - i) = CLng(s.Substring(i * 7, 7))
            Next
            ' The first element is passed by reference along with the count, so the callee reads
            ' the whole array.
            ptr_ = hp_CreateByValue2(x2(0), x2.Length, e, CByte(neg))
        End Sub

        ''' <summary>
        ''' Binary operators pass both handles and the current precisionNum_ to hp_Fun2. Neither
        ''' operand is released, and the result is a new instance.
        ''' </summary>
        Public Shared Operator -(x As ClassHPNumber, y As ClassHPNumber) As ClassHPNumber
            Dim a As New ClassHPNumber
            a.ptr_ = hp_Fun2(x.ptr_, y.ptr_, FractionFun_E.Sub_E, precisionNum_)
            Return a
        End Operator

        ''' <summary>
        ''' Negation sends the Not_E code through hp_Fun1.
        ''' </summary>
        Public Shared Operator -(x As ClassHPNumber) As ClassHPNumber
            Dim a As New ClassHPNumber
            a.ptr_ = hp_Fun1(x.ptr_, FractionFun_E.Not_E, precisionNum_)
            Return a
        End Operator

        Public Shared Operator +(x As ClassHPNumber, y As ClassHPNumber) As ClassHPNumber
            Dim a As New ClassHPNumber
            a.ptr_ = hp_Fun2(x.ptr_, y.ptr_, FractionFun_E.Add_E, precisionNum_)
            Return a
        End Operator

        ''' <summary>
        ''' A Double operand is first turned into a temporary ClassHPNumber by the Double
        ''' constructor. The temporary is used for this one call and then disposed, so its handle is
        ''' freed at once. The same pattern repeats in every Double and Int64 overload below.
        ''' </summary>
        Public Shared Operator +(x As Double, y As ClassHPNumber) As ClassHPNumber
            Dim a As New ClassHPNumber
            Dim b As New ClassHPNumber(x)
            a.ptr_ = hp_Fun2(b.ptr_, y.ptr_, FractionFun_E.Add_E, precisionNum_)
            b.Dispose()
            Return a
        End Operator

        Public Shared Operator +(x As ClassHPNumber, y As Double) As ClassHPNumber
            Dim a As New ClassHPNumber
            Dim b As New ClassHPNumber(y)
            a.ptr_ = hp_Fun2(x.ptr_, b.ptr_, FractionFun_E.Add_E, precisionNum_)
            b.Dispose()
            Return a
        End Operator

        ''' <summary>
        ''' An Int64 operand is converted through its decimal text and the String constructor, so it
        ''' is parsed from digits rather than through a Double.
        ''' </summary>
        Public Shared Operator +(x As Int64, y As ClassHPNumber) As ClassHPNumber
            Dim a As New ClassHPNumber
            Dim b As New ClassHPNumber(x.ToString)
            a.ptr_ = hp_Fun2(b.ptr_, y.ptr_, FractionFun_E.Add_E, precisionNum_)
            b.Dispose()
            Return a
        End Operator

        Public Shared Operator +(x As ClassHPNumber, y As Int64) As ClassHPNumber
            Dim a As New ClassHPNumber
            Dim b As New ClassHPNumber(y.ToString)
            a.ptr_ = hp_Fun2(x.ptr_, b.ptr_, FractionFun_E.Add_E, precisionNum_)
            b.Dispose()
            Return a
        End Operator

        Public Shared Operator -(x As Double, y As ClassHPNumber) As ClassHPNumber
            Dim a As New ClassHPNumber
            Dim b As New ClassHPNumber(x)
            a.ptr_ = hp_Fun2(b.ptr_, y.ptr_, FractionFun_E.Sub_E, precisionNum_)
            b.Dispose()
            Return a
        End Operator

        Public Shared Operator -(x As ClassHPNumber, y As Double) As ClassHPNumber
            Dim a As New ClassHPNumber
            Dim b As New ClassHPNumber(y)
            a.ptr_ = hp_Fun2(x.ptr_, b.ptr_, FractionFun_E.Sub_E, precisionNum_)
            b.Dispose()
            Return a
        End Operator

        Public Shared Operator -(x As Int64, y As ClassHPNumber) As ClassHPNumber
            Dim a As New ClassHPNumber
            Dim b As New ClassHPNumber(x.ToString)
            a.ptr_ = hp_Fun2(b.ptr_, y.ptr_, FractionFun_E.Sub_E, precisionNum_)
            b.Dispose()
            Return a
        End Operator

        Public Shared Operator -(x As ClassHPNumber, y As Int64) As ClassHPNumber
            Dim a As New ClassHPNumber
            Dim b As New ClassHPNumber(y.ToString)
            a.ptr_ = hp_Fun2(x.ptr_, b.ptr_, FractionFun_E.Sub_E, precisionNum_)
            b.Dispose()
            Return a
        End Operator

        Public Shared Operator *(x As ClassHPNumber, y As ClassHPNumber) As ClassHPNumber
            Dim a As New ClassHPNumber
            a.ptr_ = hp_Fun2(x.ptr_, y.ptr_, FractionFun_E.Mul_E, precisionNum_)
            Return a
        End Operator

        Public Shared Operator *(x As Double, y As ClassHPNumber) As ClassHPNumber
            Dim a As New ClassHPNumber
            Dim b As New ClassHPNumber(x)
            a.ptr_ = hp_Fun2(b.ptr_, y.ptr_, FractionFun_E.Mul_E, precisionNum_)
            b.Dispose()
            Return a
        End Operator

        Public Shared Operator *(x As ClassHPNumber, y As Double) As ClassHPNumber
            Dim a As New ClassHPNumber
            Dim b As New ClassHPNumber(y)
            a.ptr_ = hp_Fun2(x.ptr_, b.ptr_, FractionFun_E.Mul_E, precisionNum_)
            b.Dispose()
            Return a
        End Operator

        Public Shared Operator *(x As Int64, y As ClassHPNumber) As ClassHPNumber
            Dim a As New ClassHPNumber
            Dim b As New ClassHPNumber(x.ToString)
            a.ptr_ = hp_Fun2(b.ptr_, y.ptr_, FractionFun_E.Mul_E, precisionNum_)
            b.Dispose()
            Return a
        End Operator

        Public Shared Operator *(x As ClassHPNumber, y As Int64) As ClassHPNumber
            Dim a As New ClassHPNumber
            Dim b As New ClassHPNumber(y.ToString)
            a.ptr_ = hp_Fun2(x.ptr_, b.ptr_, FractionFun_E.Mul_E, precisionNum_)
            b.Dispose()
            Return a
        End Operator

        Public Shared Operator /(x As ClassHPNumber, y As ClassHPNumber) As ClassHPNumber
            Dim a As New ClassHPNumber
            a.ptr_ = hp_Fun2(x.ptr_, y.ptr_, FractionFun_E.Div_E, precisionNum_)
            Return a
        End Operator

        Public Shared Operator /(x As Double, y As ClassHPNumber) As ClassHPNumber
            Dim a As New ClassHPNumber
            Dim b As New ClassHPNumber(x)
            a.ptr_ = hp_Fun2(b.ptr_, y.ptr_, FractionFun_E.Div_E, precisionNum_)
            b.Dispose()
            Return a
        End Operator

        Public Shared Operator /(x As ClassHPNumber, y As Double) As ClassHPNumber
            Dim a As New ClassHPNumber
            Dim b As New ClassHPNumber(y)
            a.ptr_ = hp_Fun2(x.ptr_, b.ptr_, FractionFun_E.Div_E, precisionNum_)
            b.Dispose()
            Return a
        End Operator

        Public Shared Operator /(x As Int64, y As ClassHPNumber) As ClassHPNumber
            Dim a As New ClassHPNumber
            Dim b As New ClassHPNumber(x.ToString)
            a.ptr_ = hp_Fun2(b.ptr_, y.ptr_, FractionFun_E.Div_E, precisionNum_)
            b.Dispose()
            Return a
        End Operator

        Public Shared Operator /(x As ClassHPNumber, y As Int64) As ClassHPNumber
            Dim a As New ClassHPNumber
            Dim b As New ClassHPNumber(y.ToString)
            a.ptr_ = hp_Fun2(x.ptr_, b.ptr_, FractionFun_E.Div_E, precisionNum_)
            b.Dispose()
            Return a
        End Operator

        ''' <summary>
        ''' An integer power goes to hp_Pow with the exponent as an Int64. The Double and
        ''' ClassHPNumber exponent overloads below use the Pow2_E code through hp_Fun2 instead.
        ''' </summary>
        Public Shared Operator ^(x As ClassHPNumber, n As Int64) As ClassHPNumber
            Dim a As New ClassHPNumber
            a.ptr_ = hp_Pow(x.ptr_, n, precisionNum_)
            Return a
        End Operator

        Public Shared Operator ^(x As ClassHPNumber, n As Double) As ClassHPNumber
            Dim a As New ClassHPNumber
            Dim b As New ClassHPNumber(n)
            a.ptr_ = hp_Fun2(x.ptr_, b.ptr_, FractionFun_E.Pow2_E, precisionNum_)
            b.Dispose()
            Return a
        End Operator

        Public Shared Operator ^(x As ClassHPNumber, n As ClassHPNumber) As ClassHPNumber
            Dim a As New ClassHPNumber
            a.ptr_ = hp_Fun2(x.ptr_, n.ptr_, FractionFun_E.Pow2_E, precisionNum_)
            Return a
        End Operator

        ''' <summary>
        ''' Here the temporary is the base a and the result is built in b, so only a is disposed.
        ''' </summary>
        Public Shared Operator ^(x As Int64, n As ClassHPNumber) As ClassHPNumber
            Dim a As New ClassHPNumber(x.ToString)
            Dim b As New ClassHPNumber
            b.ptr_ = hp_Fun2(a.ptr_, n.ptr_, FractionFun_E.Pow2_E, precisionNum_)
            a.Dispose()
            Return b
        End Operator

        Public Shared Operator ^(x As Double, n As ClassHPNumber) As ClassHPNumber
            Dim a As New ClassHPNumber(x)
            Dim b As New ClassHPNumber
            b.ptr_ = hp_Fun2(a.ptr_, n.ptr_, FractionFun_E.Pow2_E, precisionNum_)
            a.Dispose()
            Return b
        End Operator

        ''' <summary>
        ''' hp_Compare is read as 2 for greater and 0 for less, so a result of 1 makes both &gt; and
        ''' &lt; return False. The equality operators call hp_IsEqu instead.
        ''' </summary>
        Public Shared Operator >(x As ClassHPNumber, y As ClassHPNumber) As Boolean
            Return hp_Compare(x.GetPtr, y.GetPtr) = 2
        End Operator

        Public Shared Operator <(x As ClassHPNumber, y As ClassHPNumber) As Boolean
            Return hp_Compare(x.GetPtr, y.GetPtr) = 0
        End Operator

        ''' <summary>
        ''' Comparisons with an Int64 build a temporary from the number's decimal text and dispose
        ''' it before returning the stored result.
        ''' </summary>
        Public Shared Operator >(x As Int64, y As ClassHPNumber) As Boolean
            Dim r As Boolean
            Dim a As New ClassHPNumber(x.ToString)
            r = hp_Compare(a.GetPtr, y.GetPtr) = 2
            a.Dispose()
            Return r
        End Operator

        Public Shared Operator <(x As Int64, y As ClassHPNumber) As Boolean
            Dim r As Boolean
            Dim a As New ClassHPNumber(x.ToString)
            r = hp_Compare(a.GetPtr, y.GetPtr) = 0
            a.Dispose()
            Return r
        End Operator

        Public Shared Operator >(x As ClassHPNumber, y As Int64) As Boolean
            Dim a As New ClassHPNumber(y.ToString)
            Dim r As Boolean
            r = hp_Compare(x.GetPtr, a.GetPtr) = 2
            a.Dispose()
            Return r
        End Operator

        Public Shared Operator <(x As ClassHPNumber, y As Int64) As Boolean
            Dim a As New ClassHPNumber(y.ToString)
            Dim r As Boolean
            r = hp_Compare(x.GetPtr, a.GetPtr) = 0
            a.Dispose()
            Return r
        End Operator

        Public Shared Operator >(x As Double, y As ClassHPNumber) As Boolean
            Dim r As Boolean
            Dim a As New ClassHPNumber(x.ToString)
            r = hp_Compare(a.GetPtr, y.GetPtr) = 2
            a.Dispose()
            Return r
        End Operator

        Public Shared Operator <(x As Double, y As ClassHPNumber) As Boolean
            Dim r As Boolean
            Dim a As New ClassHPNumber(x.ToString)
            r = hp_Compare(a.GetPtr, y.GetPtr) = 0
            a.Dispose()
            Return r
        End Operator

        Public Shared Operator >(x As ClassHPNumber, y As Double) As Boolean
            Dim a As New ClassHPNumber(y.ToString)
            Dim r As Boolean
            r = hp_Compare(x.GetPtr, a.GetPtr) = 2
            a.Dispose()
            Return r
        End Operator

        Public Shared Operator <(x As ClassHPNumber, y As Double) As Boolean
            Dim a As New ClassHPNumber(y.ToString)
            Dim r As Boolean
            r = hp_Compare(x.GetPtr, a.GetPtr) = 0
            a.Dispose()
            Return r
        End Operator

        ''' <summary>
        ''' hp_IsEqu is read as 1 for equal and 0 for not equal, and = and &lt;&gt; each test their
        ''' own value.
        ''' </summary>
        Public Shared Operator =(x As ClassHPNumber, y As ClassHPNumber) As Boolean
            Return hp_IsEqu(x.GetPtr, y.GetPtr) = 1
        End Operator

        Public Shared Operator <>(x As ClassHPNumber, y As ClassHPNumber) As Boolean
            Return hp_IsEqu(x.GetPtr, y.GetPtr) = 0
        End Operator

        Public Shared Operator =(x As Int64, y As ClassHPNumber) As Boolean
            Dim r As Boolean
            Dim a As New ClassHPNumber(x.ToString)
            r = hp_IsEqu(a.GetPtr, y.GetPtr) = 1
            a.Dispose()
            Return r
        End Operator

        Public Shared Operator <>(x As Int64, y As ClassHPNumber) As Boolean
            Dim r As Boolean
            Dim a As New ClassHPNumber(x.ToString)
            r = hp_IsEqu(a.GetPtr, y.GetPtr) = 0
            a.Dispose()
            Return r
        End Operator

        Public Shared Operator =(x As ClassHPNumber, y As Int64) As Boolean
            Dim a As New ClassHPNumber(y.ToString)
            Dim r As Boolean
            r = hp_IsEqu(x.GetPtr, a.GetPtr) = 1
            a.Dispose()
            Return r
        End Operator

        Public Shared Operator <>(x As ClassHPNumber, y As Int64) As Boolean
            Dim a As New ClassHPNumber(y.ToString)
            Dim r As Boolean
            r = hp_IsEqu(x.GetPtr, a.GetPtr) = 0
            a.Dispose()
            Return r
        End Operator

        Public Shared Operator =(x As Double, y As ClassHPNumber) As Boolean
            Dim r As Boolean
            Dim a As New ClassHPNumber(x.ToString)
            r = hp_IsEqu(a.GetPtr, y.GetPtr) = 1
            a.Dispose()
            Return r
        End Operator

        Public Shared Operator <>(x As Double, y As ClassHPNumber) As Boolean
            Dim r As Boolean
            Dim a As New ClassHPNumber(x.ToString)
            r = hp_IsEqu(a.GetPtr, y.GetPtr) = 0
            a.Dispose()
            Return r
        End Operator

        Public Shared Operator =(x As ClassHPNumber, y As Double) As Boolean
            Dim a As New ClassHPNumber(y.ToString)
            Dim r As Boolean
            r = hp_IsEqu(x.GetPtr, a.GetPtr) = 1
            a.Dispose()
            Return r
        End Operator

        Public Shared Operator <>(x As ClassHPNumber, y As Double) As Boolean
            Dim a As New ClassHPNumber(y.ToString)
            Dim r As Boolean
            r = hp_IsEqu(x.GetPtr, a.GetPtr) = 0
            a.Dispose()
            Return r
        End Operator

        ''' <summary>
        ''' Frees the handle once and then zeroes it, so a second call, or a call on a
        ''' default-constructed instance, does nothing.
        ''' </summary>
        Public Sub Dispose()
            If ptr_ <> IntPtr.Zero Then
                api_FreeHandle(ptr_)
                ptr_ = IntPtr.Zero
            End If
        End Sub

        ''' <summary>
        ''' hp_Attribute fills four Int64 slots from the handle. Slot 0 is read as the infinity flag
        ''' and slot 1 as the sign. Slot 2 is tested by IsZero and serves as the upper bound of the
        ''' limb buffer in ToString. Slot 3 is the exponent in limbs.
        ''' </summary>
        Public Function IsInf() As Boolean
            Dim x(3) As Int64
            hp_Attribute(ptr_, x(0))
            Return x(0) = 1
        End Function

        Public Function IsNegative() As Boolean
            Dim x(3) As Int64
            hp_Attribute(ptr_, x(0))
            Return x(1) = 1
        End Function

        ''' <summary>
        ''' Reports zero when slot 2 is 0, without comparing against another number.
        ''' </summary>
        Public Function IsZero() As Boolean
            Dim x(3) As Int64
            hp_Attribute(ptr_, x(0))
            Return x(2) = 0
        End Function

        ''' <summary>
        ''' Rebuilds decimal text. Limbs are joined starting from the most significant, each
        ''' zero-filled to seven digits, and then leading zeros are trimmed. Slot 3 then places the
        ''' point, seven digits per limb.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim x(3) As Int64
            hp_Attribute(ptr_, x(0))
            If x(0) = 1 Then
                If x(1) Then
                    Return "-inf"
                Else
                    Return "inf"
                End If
            End If
            ' The buffer's upper bound is slot 2, so it has slot 2 plus one elements. hp_GetValue
            ' fills it starting from its first element.
            Dim x2(CInt(x(2))) As Int64
            Dim sb As New Text.StringBuilder
            hp_GetValue(ptr_, x2(0))
            For i = x2.Length - 1 To 0 Step -1
                Dim s = x2(i).ToString
                If s.Length <> 7 Then
                    sb.Append(StrDup(7 - s.Length, "0"c))
                End If
                sb.Append(s)
            Next
            Dim s2 = sb.ToString
            While s2.StartsWith("0")
                s2 = Mid(s2, 2, s2.Length - 1)
            End While
            ' A value made only of zero digits prints as 0 with no sign, because this return comes
            ' before the sign check.
            If s2 = "" Then
                Return "0"
            End If
            ' A zero exponent skips all of this, and the digits print as an integer.
            If x(3) Then
                If x(3) < 0 Then
                    ' i is the number of digits to the left of the point: digits 12345 with
                    ' exponent -1 give i = -7 + 5 = -2.
                    Dim i = x(3) * 7 + s2.Length
                    ' When i > 0 the point is inserted and trailing zeros of the fractional part
                    ' are dropped; the point is left out if no fractional digits remain. For
                    ' digits 12345000 with exponent -1, i = 1 and the text is 1.2345.
                    If i > 0 Then
                        Dim s = s2.Substring(CInt(i), CInt(s2.Length - i)).TrimEnd("0"c)
                        If s.Length Then
                            s2 = s2.Substring(0, CInt(i)) + "." + s
                        Else
                            s2 = s2.Substring(0, CInt(i))
                        End If
                    Else
                        ' Otherwise the digits become a 0. mantissa, and i, which is zero or
                        ' negative, becomes the exponent: 12345 with exponent -1 gives 0.12345E-2.
                        s2 = "0." + s2.TrimEnd("0"c)
                        If i Then
                            s2 += "E" + i.ToString
                        End If
                    End If
                ElseIf s2.Length = 1 Then
                    ' A single digit with a positive exponent prints as that digit followed by E
                    ' and seven times the limb exponent, such as 5E7.
                    s2 += "E" + (x(3) * 7).ToString
                Else
                    ' Longer digit strings with a positive exponent are shown as a fraction below
                    ' 1 scaled by E. Digits 12 with exponent 1 give 0.12E9, which is 12 times
                    ' 10^7.
                    s2 = "0." + s2.TrimEnd("0"c) + "E" + (s2.Length + x(3) * 7).ToString
                End If

            End If

            ' The sign from slot 1 is added last, after all the branches.
            If x(1) Then Return "-" + s2

            Return s2
        End Function
    End Class

    ''' <summary>
    ''' Holds one handle to an exact fraction built from numerator and denominator limbs in base
    ''' 10^7. A parse failure in Create leaves the handle zero, which IsNothing reports. The
    ''' operators return new instances, and the caller must Dispose their handles.
    ''' </summary>
    Public Class ClassFraction

        Private ptr_ As IntPtr = IntPtr.Zero

        Public Sub New()

        End Sub

        ''' <summary>
        ''' The denominator is the single limb 1 and the sign goes to fraction_create as a flag, so
        ''' GetData only has to split the magnitude into limbs.
        ''' </summary>
        Public Sub New(v As Int64)
            Dim dat(0) As Int64
            Dim dat2 = {1L}
            If v < 0 Then
                dat = GetData(-v)
                ptr_ = fraction_create(dat(0), dat.Length, dat2(0), 1, True)
            Else
                dat = GetData(v)
                ptr_ = fraction_create(dat(0), dat.Length, dat2(0), 1, False)
            End If

        End Sub

        ''' <summary>
        ''' Accepts either separate numerator and denominator strings or, when den is empty, a
        ''' single num of the form a/b. Any malformed part makes it return before fraction_create,
        ''' which leaves the handle zero. Trailing zeros common to both parts are removed in pairs,
        ''' dividing both by the same power of ten. Then the signs are combined and each magnitude
        ''' is cut into seven-character slices, least significant limb first.
        ''' </summary>
        Private Sub Create(ByRef num As String, ByRef den As String)
            If den = "" Then
                Dim i = num.IndexOf("/")
                If i = -1 Then
                    den = "1"
                Else
                    ' A slash at the very start or end leaves one side empty, so nothing is
                    ' created. For 3/4, i = 1, which gives den 4 and num 3.
                    If i = 0 Or (i = num.Length - 1) Then Exit Sub
                    den = Mid(num, i + 2, num.Length - i - 1)
                    num = Mid(num, 1, i)
                End If
            End If
            Dim s1 = NormStr(num)
            If s1 = "" Then Exit Sub
            Dim s2 = NormStr(den)
            If s2 = "" Then Exit Sub
            ' Removes one trailing zero from both sides at a time while both end in 0, so 1200
            ' over 300 becomes 12 over 3.
            Dim min_ = Math.Min(s1.Length, s2.Length)
            Dim lena = s1.Length
            Dim lenb = s2.Length
            For i = 1 To min_
                If Not (Mid(s1, lena, 1) = "0" And Mid(s2, lenb, 1) = "0") Then Exit For
                lena -= 1
                lenb -= 1
            Next
            If lena < s1.Length Then
                s1 = Mid(s1, 1, lena)
                s2 = Mid(s2, 1, lenb)
            End If
            ' The signs of numerator and denominator are combined by toggling: one minus makes the
            ' value negative, and two cancel.
            Dim neg = s1.StartsWith("-")
            If neg Then
                If s1.Length = 1 Then
                    s1 = "0"
                Else
                    s1 = Mid(s1, 2, s1.Length - 1)
                End If
            Else
                If s1 = "" Then
                    s1 = "0"
                End If
            End If
            If s2.StartsWith("-") Then
                neg = Not neg
                If s2.Length = 1 Then
                    s2 = "0"
                Else
                    s2 = Mid(s2, 2, s2.Length - 1)
                End If
            Else
                If s2 = "" Then
                    s2 = "0"
                End If
            End If
            ' Both strings are left-padded with spaces to a multiple of 7, so each Substring call
            ' takes exactly seven characters. The slices are stored from the top index down.
            Dim n1 = s1.Length Mod 7
            Dim n2 = s2.Length Mod 7
            If n1 Then
                s1 = StrDup(7 - n1, " ") + s1
            End If
            If n2 Then
                s2 = StrDup(7 - n2, " ") + s2
            End If
            n1 = s1.Length \ 7 - 1
            n2 = s2.Length \ 7 - 1
            Dim data_num(0), data_den(0) As Int64
            ReDim data_num(n1)
            ReDim data_den(n2)
            For i = 0 To n1
                data_num(n1 - i) = CLng(s1.Substring(i * 7, 7))
            Next
            For i = 0 To n2
                data_den(n2 - i) = CLng(s2.Substring(i * 7, 7))
            Next
            ' fraction_create receives each limb array as its first element plus its length, and
            ' the combined sign as a Boolean.
            ptr_ = fraction_create(data_num(0), data_num.Length, data_den(0), data_den.Length, neg)
        End Sub

        ''' <summary>
        ''' Splits a non-negative Int64 into base-10^7 limbs, least significant first. Values below
        ''' 10^7 give one limb, values below 10^14 give two, and longer values go through the loop.
        ''' Example: 123456789012 gives {6789012, 12345}, and 0 gives {0}.
        ''' </summary>
        Private Function GetData(v As Int64) As Int64()

            Dim data(0) As Int64


            If v < 10000000 Then
                data(0) = v
                Return data
            End If

            If v < 100000000000000 Then
                ReDim data(1)
                data(0) = v Mod 10000000
                data(1) = v \ 10000000
                Return data
            End If

            Dim lst As New List(Of Int64)
            Dim v2 = v
            While v2 >= 10000000
                lst.Add(v2 Mod 10000000)
                v2 = v2 \ 10000000
            End While
            lst.Add(v2)

            ReDim data(lst.Count - 1)
            For i = 0 To data.Length - 1
                data(i) = lst(i)
            Next

            Return data

        End Function

        ''' <summary>
        ''' The mixed constructors turn the integer side into decimal text and reuse the string
        ''' parser, so they share its validation and trailing-zero removal.
        ''' </summary>
        Public Sub New(num As String, den As Int64)
            Dim s = den.ToString
            Create(num, s)
        End Sub

        Public Sub New(num As Int64, den As String)
            Dim s = num.ToString
            Create(s, den)
        End Sub

        Public Sub New(num As String, den As String)
            Create(num, den)
        End Sub

        ''' <summary>
        ''' The sign is negative only when exactly one of num and den is negative; a zero in either
        ''' gives a positive flag. The magnitudes come from Math.Abs before they are split into
        ''' limbs.
        ''' </summary>
        Public Sub New(num As Int64, den As Int64)
            Dim neg = (Math.Sign(num) * Math.Sign(den)) < 0
            Dim dat_num() = GetData(Math.Abs(num))
            Dim dat_den() = GetData(Math.Abs(den))
            ptr_ = fraction_create(dat_num(0), dat_num.Length, dat_den(0), dat_den.Length, neg)
        End Sub

        ''' <summary>
        ''' True when no handle is held, which includes after a failed parse in Create and after
        ''' Dispose.
        ''' </summary>
        Public Function IsNothing() As Boolean
            Return ptr_ = IntPtr.Zero
        End Function

        ''' <summary>
        ''' Cleans one side of a fraction. Commas, spaces, LF and CR are removed, a leading minus is
        ''' set aside, and the rest must be plain digits or mantissa e exponent. The exponent form
        ''' expands into the mantissa followed by that many zeros, and a missing mantissa counts as
        ''' 1: -12e3 gives -12000 and e5 gives 100000. A lone minus, an empty exponent, a decimal
        ''' point, a signed exponent or exponent text longer than 100000 characters returns an empty
        ''' string, which Create treats as failure.
        ''' </summary>
        Private Function NormStr(ByRef s As String) As String
            Dim r = s.Replace(",", "").Replace(" ", "").Replace(vbLf, "").Replace(vbCr, "")
            Dim neg = r.StartsWith("-")
            If neg = True Then
                If r.Length = 1 Then
                    Return ""
                Else
                    r = Mid(r, 2, r.Length - 1)
                End If
            End If
            r = r.ToLower
            Dim i = r.IndexOf("e")
            ' The regex matches the first run of digits, so comparing its length with the whole
            ' string's length confirms that the string is digits only.
            Dim re As New System.Text.RegularExpressions.Regex("\d+")
            If i = -1 Then
                If re.Match(r).Length <> r.Length Then Return ""
                NormStr2(r)
                If neg Then
                    Return "-" + r
                Else
                    Return r
                End If
            End If
            If i + 1 < r.Length Then
                Dim s1 As String
                If i Then
                    s1 = Mid(r, 1, i)
                    NormStr2(s1)
                    If re.Match(s1).Length <> s1.Length Then Return ""
                Else
                    s1 = "1"
                End If

                Dim s2 = Mid(r, i + 2, r.Length - i - 1)
                NormStr2(s2)
                If re.Match(s2).Length <> s2.Length Or s2.Length > 100000 Then Return ""
                If neg Then
                    s1 = "-" + s1
                End If

                Return s1 + StrDup(CInt(s2), "0")

            End If

            Return ""

        End Function

        ''' <summary>
        ''' Strips leading zeros but keeps the last character, so 000 becomes 0 and 007 becomes 7.
        ''' </summary>
        Private Sub NormStr2(ByRef s As String)
            While s.StartsWith("0") And s.Length > 1
                s = Mid(s, 2, s.Length - 1)
            End While
        End Sub


        ''' <summary>
        ''' fraction_attribute fills five Int32 slots; the infinity flag, sign, numerator limb count
        ''' and denominator limb count are read from the first four. The minus is written before the
        ''' infinity check, giving -inf. Limbs are joined from the most significant down,
        ''' zero-filled to seven digits. A zero numerator returns 0 with no sign, and a denominator
        ''' of exactly 1 is left out.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim sb_ As New Text.StringBuilder
            Dim x(4) As Int32
            fraction_attribute(ptr_, x(0))
            Dim isinf As Boolean = x(0) <> 0
            Dim isneg As Boolean = x(1) <> 0
            Dim num_len As Integer = x(2)
            Dim den_len As Integer = x(3)
            If isneg Then
                sb_.Append("-")
            End If
            If isinf Then
                sb_.Append("inf")
                Return sb_.ToString
            End If

            Dim dat_num(0), dat_den(0) As Int64
            num_len -= 1
            den_len -= 1
            ReDim dat_num(num_len)
            ReDim dat_den(den_len)
            fraction_data(ptr_, dat_num(0), dat_den(0))
            If dat_num(0) = 0 And num_len = 0 Then
                Return "0"
            End If
            ' The most significant limb is not padded, so no leading zeros appear.
            sb_.Append(dat_num(num_len).ToString)
            If num_len Then
                For i = num_len - 1 To 0 Step -1
                    Dim s = dat_num(i).ToString
                    Dim n = 7 - s.Length
                    If n Then sb_.Append(StrDup(n, "0"c))
                    sb_.Append(s)
                Next
            End If
            ' An integer value prints without a denominator; otherwise the form is numerator /
            ' denominator, for example 3 / 4.
            If dat_den(0) = 1 And den_len = 0 Then
                Return sb_.ToString
            End If
            sb_.Append(" / ")
            sb_.Append(dat_den(den_len).ToString)
            If den_len Then
                For i = den_len - 1 To 0 Step -1
                    Dim s = dat_den(i).ToString
                    Dim n = 7 - s.Length
                    If n Then sb_.Append(StrDup(n, "0"c))
                    sb_.Append(s)
                Next
            End If
            Return sb_.ToString
        End Function


        ''' <summary>
        ''' Exposes the raw handle for the module functions, while the instance keeps ownership of
        ''' it.
        ''' </summary>
        Public Function Ptr() As IntPtr
            Return ptr_
        End Function

        ''' <summary>
        ''' Overwrites the handle without freeing the current one, so it is meant for a freshly
        ''' created instance.
        ''' </summary>
        Public Sub SetPtr(handle As IntPtr)
            Me.ptr_ = handle
        End Sub

        Public Sub Dispose()
            If Me.ptr_ <> IntPtr.Zero Then
                api_FreeHandle(Me.ptr_)
                Me.ptr_ = IntPtr.Zero
            End If
        End Sub

        ''' <summary>
        ''' Binary fraction operators pass both handles to fraction_fun2 with True as the last
        ''' argument and wrap the new handle. The operands stay owned by the caller.
        ''' </summary>
        Public Shared Operator +(x As ClassFraction, y As ClassFraction) As ClassFraction
            Dim a As New ClassFraction
            a.ptr_ = fraction_fun2(x.ptr_, y.ptr_, FractionFun_E.Add_E, True)
            Return a
        End Operator

        ''' <summary>
        ''' An Int64 operand becomes a temporary ClassFraction with denominator 1, which Dispose
        ''' frees right after the call. Setting a to Nothing only drops the local reference.
        ''' </summary>
        Public Shared Operator +(x As Int64, y As ClassFraction) As ClassFraction
            Dim a As New ClassFraction(x)
            Dim b As New ClassFraction
            b.ptr_ = fraction_fun2(a.ptr_, y.ptr_, FractionFun_E.Add_E, True)
            a.Dispose()
            a = Nothing
            Return b
        End Operator

        Public Shared Operator +(x As ClassFraction, y As Int64) As ClassFraction
            Dim a As New ClassFraction(y)
            Dim b As New ClassFraction
            b.ptr_ = fraction_fun2(x.ptr_, a.ptr_, FractionFun_E.Add_E, True)
            a.Dispose()
            a = Nothing
            Return b
        End Operator

        Public Shared Operator -(x As ClassFraction, y As ClassFraction) As ClassFraction
            Dim a As New ClassFraction
            a.ptr_ = fraction_fun2(x.ptr_, y.ptr_, FractionFun_E.Sub_E, True)
            Return a
        End Operator

        ''' <summary>
        ''' Negation passes zeros for the unused integers with Not_E, the same unary path
        ''' FractionAbs and FractionInverse use.
        ''' </summary>
        Public Shared Operator -(x As ClassFraction) As ClassFraction
            Dim a As New ClassFraction
            a.ptr_ = fraction_fun(x.ptr_, 0, 0, FractionFun_E.Not_E)
            Return a
        End Operator

        Public Shared Operator *(x As ClassFraction, y As ClassFraction) As ClassFraction
            Dim a As New ClassFraction
            a.ptr_ = fraction_fun2(x.ptr_, y.ptr_, FractionFun_E.Mul_E, True)
            Return a
        End Operator

        Public Shared Operator *(x As Int64, y As ClassFraction) As ClassFraction
            Dim a As New ClassFraction(x)
            Dim b As New ClassFraction
            b.ptr_ = fraction_fun2(a.ptr_, y.ptr_, FractionFun_E.Mul_E, True)
            a.Dispose()
            a = Nothing
            Return b
        End Operator

        Public Shared Operator *(x As ClassFraction, y As Int64) As ClassFraction
            Dim a As New ClassFraction(y)
            Dim b As New ClassFraction
            b.ptr_ = fraction_fun2(x.ptr_, a.ptr_, FractionFun_E.Mul_E, True)
            a.Dispose()
            a = Nothing
            Return b
        End Operator

        Public Shared Operator /(x As ClassFraction, y As ClassFraction) As ClassFraction
            Dim a As New ClassFraction
            a.ptr_ = fraction_fun2(x.ptr_, y.ptr_, FractionFun_E.Div_E, True)
            Return a
        End Operator

        Public Shared Operator /(x As Int64, y As ClassFraction) As ClassFraction
            Dim a As New ClassFraction(x)
            Dim b As New ClassFraction
            b.ptr_ = fraction_fun2(a.ptr_, y.ptr_, FractionFun_E.Div_E, True)
            a.Dispose()
            a = Nothing
            Return b
        End Operator

        Public Shared Operator /(x As ClassFraction, y As Int64) As ClassFraction
            Dim a As New ClassFraction(y)
            Dim b As New ClassFraction
            b.ptr_ = fraction_fun2(x.ptr_, a.ptr_, FractionFun_E.Div_E, True)
            a.Dispose()
            a = Nothing
            Return b
        End Operator

        ''' <summary>
        ''' The Int64 power is passed in both integer slots of fraction_fun together with Pow_E.
        ''' </summary>
        Public Shared Operator ^(x As ClassFraction, y As Int64) As ClassFraction
            Dim a As New ClassFraction
            a.ptr_ = fraction_fun(x.ptr_, y, y, FractionFun_E.Pow_E)
            Return a
        End Operator

        ''' <summary>
        ''' fraction_compare is read as 1 for greater, -1 for less and 0 for equal, so =, &lt;&gt;,
        ''' &lt; and &gt; all come from that one call.
        ''' </summary>
        Public Shared Operator >(x As ClassFraction, y As ClassFraction) As Boolean
            Return fraction_compare(x.ptr_, y.ptr_) = 1
        End Operator

        Public Shared Operator <(x As ClassFraction, y As ClassFraction) As Boolean
            Return fraction_compare(x.ptr_, y.ptr_) = -1
        End Operator

        ''' <summary>
        ''' A comparison with an Int64 wraps it in a temporary fraction, compares, disposes the
        ''' temporary and then returns the saved result.
        ''' </summary>
        Public Shared Operator >(x As Int64, y As ClassFraction) As Boolean
            Dim a As New ClassFraction(x)
            Dim b = fraction_compare(a.ptr_, y.ptr_) = 1
            a.Dispose()
            Return b
        End Operator

        Public Shared Operator <(x As Int64, y As ClassFraction) As Boolean
            Dim a As New ClassFraction(x)
            Dim b = fraction_compare(a.ptr_, y.ptr_) = -1
            a.Dispose()
            Return b
        End Operator

        Public Shared Operator >(x As ClassFraction, y As Int64) As Boolean
            Dim a As New ClassFraction(y)
            Dim b = fraction_compare(x.ptr_, a.ptr_) = 1
            a.Dispose()
            a = Nothing
            Return b
        End Operator

        Public Shared Operator <(x As ClassFraction, y As Int64) As Boolean
            Dim a As New ClassFraction(y)
            Dim b = fraction_compare(x.ptr_, a.ptr_) = -1
            a.Dispose()
            a = Nothing
            Return b
        End Operator

        Public Shared Operator =(x As ClassFraction, y As ClassFraction) As Boolean
            Return fraction_compare(x.ptr_, y.ptr_) = 0
        End Operator

        Public Shared Operator <>(x As ClassFraction, y As ClassFraction) As Boolean
            Return fraction_compare(x.ptr_, y.ptr_) <> 0
        End Operator

        Public Shared Operator =(x As Int64, y As ClassFraction) As Boolean
            Dim a As New ClassFraction(x)
            Dim b = fraction_compare(a.ptr_, y.ptr_) = 0
            a.Dispose()
            Return b
        End Operator

        Public Shared Operator <>(x As Int64, y As ClassFraction) As Boolean
            Dim a As New ClassFraction(x)
            Dim b = fraction_compare(a.ptr_, y.ptr_) <> 0
            a.Dispose()
            Return b
        End Operator

        Public Shared Operator =(x As ClassFraction, y As Int64) As Boolean
            Dim a As New ClassFraction(y)
            Dim b = fraction_compare(x.ptr_, a.ptr_) = 0
            a.Dispose()
            a = Nothing
            Return b
        End Operator

        Public Shared Operator <>(x As ClassFraction, y As Int64) As Boolean
            Dim a As New ClassFraction(y)
            Dim b = fraction_compare(x.ptr_, a.ptr_) <> 0
            a.Dispose()
            a = Nothing
            Return b
        End Operator


    End Class

End Module
