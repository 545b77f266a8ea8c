Imports System.Math
''' <summary>
''' Plural is a class, so assigning one variable to another shares one instance. The routines below
''' use CloneFrom or fresh objects wherever a shared instance would later be written through its
''' fields. A NaN in either part makes the value bad; the operators and Plural functions test isBad
''' first and return a bad result.
''' </summary>
<Serializable()>
Public Class Plural
    Public Real, Imag As Double '复数的实部和虚部
    Public Name As String '复数的名字
    ''' <summary>
    ''' Sine of a real argument. Negative input uses sin(−x) = −sin(x). Below 1e9 the value goes
    ''' straight to math_sin. Up to 7.9e28 it is first reduced modulo temp.PI2 in Decimal, whose
    ''' range ends near 7.9e28. Larger values go to Sin_Cos_Tan_Call. When
    ''' FormNumber.PluralZeroIsOpen is set, results smaller in magnitude than FormNumber.PluralZero
    ''' come back as exactly 0.
    ''' </summary>
    Public Shared Function Sin(value As Double) As Double '真正的末端
        Dim re As Double
        Dim temp As New ClassMatrix
        If value < 0 Then
            re = -Sin(-value)
        ElseIf value < 1000000000.0 Then
            re = math_sin(value)
        ElseIf value < 7.9E+28 Then
            ' The subtraction is done in Decimal, so two values of the input's size are not
            ' cancelled in Double. The 7.9E+28 bound keeps CDec(value) inside Decimal's range.
            re = math_sin(CDbl(CDec(value) - Math.Truncate(CDec(value) / CDec(temp.PI2)) * CDec(temp.PI2)))
        Else
            re = temp.Sin_Cos_Tan_Call(value, 1)
        End If
        If FormNumber.PluralZeroIsOpen Then
            If Math.Abs(re) < FormNumber.PluralZero Then re = 0
        End If
        Return re
    End Function

    ''' <summary>
    ''' Cosine of a real argument, with the same magnitude bands and zero snapping as Sin.
    ''' </summary>
    Public Shared Function Cos(value As Double) As Double '真正的末端
        Dim re As Double
        Dim temp As New ClassMatrix
        ' Cosine is even, so the sign is dropped once instead of recursing as Sin and Tan do.
        value = Math.Abs(value)
        If value < 1000000000.0 Then
            re = math_cos(value)
        ElseIf value < 7.9E+28 Then
            re = math_cos(CDbl(CDec(value) - Math.Truncate(CDec(value) / CDec(temp.PI2)) * CDec(temp.PI2)))
        Else
            re = temp.Sin_Cos_Tan_Call(value, 2)
        End If
        If FormNumber.PluralZeroIsOpen Then
            If Math.Abs(re) < FormNumber.PluralZero Then re = 0
        End If
        Return re
    End Function

    ''' <summary>
    ''' Tangent of a real argument, with the same bands and zero snapping as Sin. Odd symmetry
    ''' handles negative input.
    ''' </summary>
    Public Shared Function Tan(value As Double) As Double '真正的末端
        Dim re As Double
        Dim temp As New ClassMatrix
        If value < 0 Then
            re = -Tan(-value)
        ElseIf value < 1000000000.0 Then
            re = math_tan(value)
        ElseIf value < 7.9E+28 Then
            re = math_tan(CDbl(CDec(value) - Math.Truncate(CDec(value) / CDec(temp.PI2)) * CDec(temp.PI2)))
        Else
            re = temp.Sin_Cos_Tan_Call(value, 3)
        End If
        If FormNumber.PluralZeroIsOpen Then
            If Math.Abs(re) < FormNumber.PluralZero Then re = 0
        End If
        Return re
    End Function

    Public Sub New() '构造函数
        Me.Real = 0
        Me.Imag = 0
        Me.Name = ""
    End Sub
    Public Sub New(ByRef r As Double) '构造函数
        Me.Real = r
        Me.Imag = 0
        Me.Name = ""
    End Sub
    Public Sub New(ByRef r As Double, ByRef i As Double)
        Me.Real = r
        Me.Imag = i
        Me.Name = ""
    End Sub
    ''' <summary>
    ''' Name is left unchanged.
    ''' </summary>
    Public Sub SetBad() '设置为bad
        Me.Real = Double.NaN
        Me.Imag = Double.NaN
    End Sub
    ''' <summary>
    ''' Copies only Real and Imag; Name is left as it was. Use this instead of assignment when the
    ''' source object is written again later, because assignment would make both variables the same
    ''' instance.
    ''' </summary>
    Public Sub CloneFrom(ByRef z As Plural) '复制对象，不生成新对象
        Me.Real = z.Real
        Me.Imag = z.Imag
    End Sub
    ''' <summary>
    ''' Lets Double values mix with Plural, for example PluralEi returning Double.NegativeInfinity.
    ''' </summary>
    Public Overloads Shared Widening Operator CType(x As Double) As Plural '隐式转换为 复数
        Dim r As New Plural With {.Real = x}
        Return r
    End Operator
    Public Overloads Shared Operator -(ByVal x As Plural) As Plural '负号
        Dim ltemp As New Plural
        If x.isBad Then
            ltemp.SetBad()
            Return ltemp
        End If
        ltemp.Real = -x.Real
        ltemp.Imag = -x.Imag
        Return ltemp
    End Operator
    ''' <summary>
    ''' Plain equality, with the same rule that bad equals bad.
    ''' </summary>
    Public Overloads Shared Operator Like(ByVal x As Plural, ByVal y As Plural) As Boolean '判断是否
        Return (x = y)
    End Operator
    ''' <summary>
    ''' Two bad values compare equal here, unlike NaN under IEEE rules, so a bad result can be
    ''' detected with =. Otherwise both parts must match exactly, with no tolerance.
    ''' </summary>
    Public Overloads Shared Operator =(ByVal x As Plural, ByVal y As Plural) As Boolean '判断是否等于 复数
        If x.isBad() Then Return y.isBad()
        Return (x.Real = y.Real) And (x.Imag = y.Imag)
    End Operator


    ''' <summary>
    ''' A bad value, or one with a nonzero imaginary part, never equals a Double.
    ''' </summary>
    Public Overloads Shared Operator =(ByVal x As Double, ByVal y As Plural) As Boolean '判断是否等于
        If y.Imag <> 0 Or y.isBad Then
            Return False
        Else
            Return (x = y.Real)
        End If
    End Operator
    Public Overloads Shared Operator =(ByVal x As Plural, ByVal y As Double) As Boolean '判断是否等于
        If x.Imag <> 0 Or x.isBad Then
            Return False
        Else
            Return (y = x.Real)
        End If
    End Operator


    ''' <summary>
    ''' Mirrors =: bad &lt;&gt; bad is False, and bad &lt;&gt; good is True.
    ''' </summary>
    Public Overloads Shared Operator <>(ByVal x As Plural, ByVal y As Plural) As Boolean '判断是否不等于
        If x.isBad() Then Return (y.isBad() = False)
        Return ((x.Real <> y.Real) Or (x.Imag <> y.Imag))
    End Operator
    Public Overloads Shared Operator <>(ByVal x As Double, ByVal y As Plural) As Boolean '判断是否不等于
        If (y.Imag <> 0) Or y.isBad Then
            Return True
        Else
            Return (x <> y.Real)
        End If
    End Operator
    Public Overloads Shared Operator <>(ByVal x As Plural, ByVal y As Double) As Boolean '判断是否不等于
        If (x.Imag <> 0) Or x.isBad Then
            Return True
        Else
            Return (y <> x.Real)
        End If
    End Operator


    ''' <summary>
    ''' A bad operand makes the whole result bad (both parts NaN), rather than leaving NaN in only
    ''' one part.
    ''' </summary>
    Public Overloads Shared Operator +(ByVal x As Plural, ByVal y As Plural) As Plural '加号
        Dim a As New Plural
        If (x.isBad Or y.isBad) Then
            a.SetBad()
            Return a
        End If
        a.Real = x.Real + y.Real
        a.Imag = x.Imag + y.Imag
        Return a
    End Operator
    Public Overloads Shared Operator +(ByVal x As Plural, ByVal y As Double) As Plural
        Dim a As New Plural
        If (x.isBad Or Double.IsNaN(y)) Then
            a.SetBad()
            Return a
        End If
        a.Real = x.Real + y
        a.Imag = x.Imag
        Return a
    End Operator
    Public Overloads Shared Operator +(ByVal x As Double, ByVal y As Plural) As Plural
        Dim a As New Plural
        If (y.isBad Or Double.IsNaN(x)) Then
            a.SetBad()
            Return a
        End If
        a.Real = x + y.Real
        a.Imag = y.Imag
        Return a
    End Operator

    Public Overloads Shared Operator -(ByVal x As Plural, ByVal y As Plural) As Plural '减号
        Dim a As New Plural
        If (x.isBad Or y.isBad) Then
            a.SetBad()
            Return a
        End If
        a.Real = x.Real - y.Real
        a.Imag = x.Imag - y.Imag
        Return a
    End Operator
    Public Overloads Shared Operator -(ByVal x As Plural, ByVal y As Double) As Plural
        Dim a As New Plural
        If (x.isBad Or Double.IsNaN(y)) Then
            a.SetBad()
            Return a
        End If
        a.Real = x.Real - y
        a.Imag = x.Imag
        Return a
    End Operator
    Public Overloads Shared Operator -(ByVal x As Double, ByVal y As Plural) As Plural
        Dim a As New Plural
        If (y.isBad Or Double.IsNaN(x)) Then
            a.SetBad()
            Return a
        End If
        a.Real = x - y.Real
        a.Imag = -y.Imag
        Return a
    End Operator

    Public Overloads Shared Operator *(ByVal obj1 As Plural, ByVal obj2 As Plural) As Plural '乘法
        Dim a As New Plural

        If (obj1.isBad Or obj2.isBad) Then
            a.SetBad()
            Return a
        End If
        ' With both imaginary parts zero, only the real product is formed, so Imag stays exactly
        ' 0. The general formula would put 0·∞ = NaN into the imaginary part when a real part is
        ' infinite.
        If ((obj1.Imag = 0) And (obj2.Imag = 0)) Then
            a.Real = obj1.Real * obj2.Real
        Else
            a.Imag = obj1.Real * obj2.Imag + obj1.Imag * obj2.Real
            a.Real = obj1.Real * obj2.Real - obj1.Imag * obj2.Imag
        End If
        Return a
    End Operator
    Public Overloads Shared Operator *(ByVal x As Plural, ByVal y As Double) As Plural
        Dim a As New Plural
        If (x.isBad Or Double.IsNaN(y)) Then
            a.SetBad()
            Return a
        End If
        a.Real = x.Real * y
        a.Imag = x.Imag * y
        Return a
    End Operator
    Public Overloads Shared Operator *(ByVal x As Double, ByVal y As Plural) As Plural
        Dim a As New Plural
        If (y.isBad Or Double.IsNaN(x)) Then
            a.SetBad()
            Return a
        End If
        a.Real = x * y.Real
        a.Imag = x * y.Imag
        Return a
    End Operator

    Public Overloads Shared Operator /(ByVal obj1 As Plural, ByVal obj2 As Plural) As Plural
        Dim r As Double
        Dim a As New Plural
        If (obj1.isBad Or obj2.isBad) Then
            a.SetBad()
            Return a
        End If
        ' Real divided by real. A zero divisor with a positive or negative numerator gives the
        ' matching infinity instead of going through the complex formula.
        If ((obj1.Imag = 0) And (obj2.Imag = 0)) Then
            If (obj2.Real = 0) Then
                If (obj1.Real > 0) Then
                    a.Real = Double.PositiveInfinity
                ElseIf (obj1.Real < 0) Then
                    a.Real = Double.NegativeInfinity
                Else
                    a.Real = 1
                End If
                Return a
            End If
            a.Real = obj1.Real / obj2.Real
        Else
            ' The denominator is |obj2|²: (a+bi)/(c+di) = ((ac+bd) + (bc−ad)i)/(c²+d²). Example:
            ' (1+2i)/(1+i) has r = 2, real part 3/2 = 1.5, imaginary part 1/2 = 0.5.
            r = obj2.Real ^ 2.0# + obj2.Imag ^ 2.0#
            ' A zero complex divisor divides each part by 0.0, giving a signed infinity or NaN in
            ' each part.
            If (r = 0) Then
                a.Real = obj1.Real / 0.0#
                a.Imag = obj1.Imag / 0.0#
            Else
                a.Real = (obj1.Real * obj2.Real + obj1.Imag * obj2.Imag) / r
                a.Imag = (obj1.Imag * obj2.Real - obj1.Real * obj2.Imag) / r
            End If
        End If
        Return a
    End Operator
    Public Overloads Shared Operator /(ByVal x As Plural, ByVal y As Double) As Plural
        Dim a As New Plural
        If (Double.IsNaN(y) Or x.isBad) Then
            a.SetBad()
            Return a
        End If
        a.Real = x.Real / y
        a.Imag = x.Imag / y
        Return a
    End Operator
    Public Overloads Shared Operator /(ByVal x As Double, ByVal y As Plural) As Plural
        Dim a As New Plural
        If (Double.IsNaN(x) Or y.isBad) Then
            a.SetBad()
            Return a
        End If
        ' Promoting x and reusing Plural / Plural keeps that operator's zero-divisor rules for
        ' Double / Plural.
        a.Real = x
        Return a / y
    End Operator

    ''' <summary>
    ''' Power. A zero exponent returns 1 for any non-bad base. Real to real goes through
    ''' FormNumber.MyPow, and a NaN from it falls through to the polar form. A purely imaginary base
    ''' with an integer exponent is done by cycling powers of i. A zero base with a non-real
    ''' exponent returns 0.
    ''' </summary>
    Public Overloads Shared Operator ^(ByVal obj1 As Plural, ByVal obj2 As Plural) As Plural '开方
        Dim c As New Plural
        Dim a As New Plural
        Dim ii As Long
        If (obj1.isBad Or obj2.isBad) Then
            a.SetBad()
            Return a
        End If
        If (obj2.Imag = 0) Then
            If (obj2.Real = 0) Then
                a.Real = 1.0#
                Return a
            End If
            If (obj1.Imag = 0) Then
                a.Real = FormNumber.MyPow(obj1.Real, obj2.Real)
                If Double.IsNaN(a.Real) Then GoTo 1
                Return a
            End If
            ' Only a base with zero real part can use the i-power table below. A nonzero real part
            ' goes to the polar form.
            If (obj1.Real <> 0) Then GoTo 1
            ii = CLng(obj2.Real)
            ' Non-integer exponents also take the polar path.
            If (obj2.Real <> ii) Then GoTo 1
            c.Real = FormNumber.MyPow(obj1.Imag, ii)
            ' (bi)^n = bⁿ·iⁿ, and iⁿ repeats every 4: 1, i, −1, −i. Example: (2i)^3 has n mod 4 =
            ' 3 and c = 8, so the result is −8i.
            If (ii > 0) Then
                ii = ii Mod 4
                If (ii = 0) Then
                    a.Real = c.Real
                ElseIf (ii = 1) Then
                    a.Imag = c.Real
                ElseIf (ii = 2) Then
                    a.Real = -c.Real
                Else
                    a.Imag = -c.Real
                End If
            Else
                ' For negative n, i^(−1) = −i and i^(−3) = i, so cases 1 and 3 swap signs relative
                ' to the positive branch. Example: (2i)^(−1) has c = 0.5, giving −0.5i.
                ii = (-ii) Mod 4
                If (ii = 0) Then
                    a.Real = c.Real
                ElseIf (ii = 1) Then
                    a.Imag = -c.Real
                ElseIf (ii = 2) Then
                    a.Real = -c.Real
                Else
                    a.Imag = c.Real
                End If
            End If
            Return a
        End If
        ' 0 raised to a non-real exponent returns the zero that a was built with. The polar form
        ' below would need log 0.
        If (obj1.Real = 0) And (obj1.Imag = 0) Then Return a
1:      Dim r As Double = obj1.Real ^ 2.0# + obj1.Imag ^ 2.0#
        ' Polar form. log z = log|z| + i·arg z; w·log z is split into a real part (a.Real) and an
        ' angle n, then the result is e^(real)·(cos n + i sin n). Cos and Sin here are this
        ' class's shared versions, so zero snapping applies.
        r = Log(Sqrt(r))
        Dim n As Double = Atan2(obj1.Imag, obj1.Real)
        a.Real = obj2.Real * r - obj2.Imag * n
        n = obj2.Real * n + obj2.Imag * r
        r = Exp(a.Real)
        a.Real = r * Cos(n)
        a.Imag = r * Sin(n)
        Return a
    End Operator
    Public Overloads Shared Operator ^(ByVal x As Plural, ByVal y As Double) As Plural
        Dim a As New Plural
        If (Double.IsNaN(y) Or x.isBad) Then
            a.SetBad()
            Return a
        End If
        a.Real = y
        Return x ^ a
    End Operator
    Public Overloads Shared Operator ^(ByVal x As Double, ByVal y As Plural) As Plural
        Dim a As New Plural
        If (Double.IsNaN(x) Or y.isBad) Then
            a.SetBad()
            Return a
        End If
        a.Real = x
        Return a ^ y
    End Operator

    ''' <summary>
    ''' Principal complex logarithm. Zero returns Nothing, not a bad value, so callers must test for
    ''' Nothing. A negative real takes the general path, where Atan2 gives imaginary part π.
    ''' </summary>
    Public Function PluralLog(ByVal obj1 As Plural) As Plural '输入log
        Dim a As New Plural
        If (obj1.isBad) Then
            a.SetBad()
            Return a
        End If
        If ((obj1.Imag = 0)) Then
            If (obj1.Real = 0) Then
                Return Nothing
            End If
            If (obj1.Real > 0) Then
                a.Real = Math.Log(obj1.Real)
                Return a
            End If
        End If

        a.Real = Math.Log(Math.Sqrt(obj1.Real ^ 2.0# + obj1.Imag ^ 2.0#))
        a.Imag = Math.Atan2(obj1.Imag, obj1.Real)
        Return a
    End Function


    ''' <summary>
    ''' sin(x+iy) = sin x·cosh y + i·cos x·sinh y. c holds e^y and e^(−y) as scratch, not a complex
    ''' number. Real input keeps Imag exactly 0.
    ''' </summary>
    Public Function PluralSin(ByVal obj As Plural) As Plural '输入Sin
        Dim c, a As New Plural
        If (obj.isBad) Then
            a.SetBad()
            Return a
        End If
        If (obj.Imag = 0) Then
            a.Real = Sin(obj.Real)
        Else
            Dim h, l As Double
            h = Cos(obj.Real)
            l = Sin(obj.Real)
            c.Real = Math.Exp(obj.Imag)
            c.Imag = Math.Exp(-obj.Imag)
            a.Real = l * ((c.Real) + (c.Imag)) / 2
            a.Imag = h * ((c.Real) - (c.Imag)) / 2
        End If
        Return a
    End Function

    ''' <summary>
    ''' cos(x+iy) = cos x·cosh y − i·sin x·sinh y, with the sign carried by (e^(−y) − e^y).
    ''' </summary>
    Public Function PluralCos(ByVal obj As Plural) As Plural '输入Cos
        Dim c, a As New Plural
        If (obj.isBad) Then
            a.SetBad()
            Return a
        End If
        If (obj.Imag = 0) Then
            a.Real = Cos(obj.Real)
        Else
            Dim h, l As Double
            h = Cos(obj.Real)
            l = Sin(obj.Real)
            c.Real = Math.Exp(obj.Imag)
            c.Imag = Math.Exp(-obj.Imag)
            a.Real = h * ((c.Real) + (c.Imag)) / 2
            a.Imag = l * ((c.Imag) - (c.Real)) / 2

        End If
        Return a
    End Function
    ''' <summary>
    ''' tan z = sin z / cos z, both written with e^y and e^(−y): c = 2·sin z and a = 2·cos z, then
    ''' divided inline.
    ''' </summary>
    Public Function PluralTan(ByVal obj As Plural) As Plural '输入tan
        Dim c, a As New Plural
        If (obj.isBad) Then
            a.SetBad()
            Return a
        End If
        If (obj.Imag = 0) Then
            a.Real = Tan(obj.Real)
        Else
            Dim h, l As Double
            h = Cos(obj.Real)
            l = Sin(obj.Real)
            Dim sinh, cosh As Double
            ' For |y| > 40, both exponentials are divided by e^|y|. The ratio is unchanged, and
            ' the dropped term e^(−2|y|) < e^(−80) ≈ 1.8e−35 is below Double resolution next to 1.
            ' Here sinh and cosh hold scaled e^y and e^(−y), not the hyperbolic functions.
            If (obj.Imag > 40) Then
                sinh = 1
                cosh = Math.Exp(-obj.Imag - obj.Imag)
            ElseIf obj.Imag < -40 Then
                sinh = Math.Exp(obj.Imag + obj.Imag)
                cosh = 1
            Else
                sinh = Math.Exp(obj.Imag)
                cosh = Math.Exp(-obj.Imag)
            End If
            c.Imag = h * (sinh - cosh)
            c.Real = l * (sinh + cosh)
            a.Real = h * (sinh + cosh)
            a.Imag = -l * (sinh - cosh)
            h = a.Real ^ 2 + a.Imag ^ 2
            l = (a.Real * c.Real + a.Imag * c.Imag) / h
            a.Imag = (a.Real * c.Imag - a.Imag * c.Real) / h
            a.Real = l
        End If
        Return a
    End Function
    ''' <summary>
    ''' asin z = −i·log(iz ± √(1 − z²)); IsTrue selects +. Real input in [−1, 1] uses Math.Asin and
    ''' ignores IsTrue.
    ''' </summary>
    Public Function PluralAsin(ByVal obj As Plural, IsTrue As Boolean) As Plural '输入Asin
        Dim a, c As Plural
        If (obj.isBad) Then
            c = New Plural
            c.SetBad()
            Return c
        End If
        If (obj.Imag = 0) And (Abs(obj.Real) <= 1) Then
            a = New Plural
            a.Real = Asin(obj.Real)
        Else
            c = New Plural
            ' c = 1 − z²: real part 1 − x² + y², imaginary part −2xy (doubled on the next lines).
            c.Real = 1.0# - obj.Real ^ 2 + obj.Imag ^ 2
            c.Imag = -obj.Imag * obj.Real
            c.Imag += c.Imag
            c = PluralSqrt(c)
            ' iz = −y + ix, so x goes to the imaginary part and −y to the real part.
            If IsTrue Then
                c.Imag += obj.Real
                c.Real -= obj.Imag
            Else
                c.Imag = obj.Real - c.Imag
                c.Real = -obj.Imag - c.Real
            End If
            a = PluralLog(c)
            ' Multiplies by −i: −i·(u + iv) = v − iu. c.Real is the temporary because a.Real is
            ' overwritten.
            c.Real = a.Imag
            a.Imag = -a.Real
            a.Real = c.Real
        End If
        Return a
    End Function
    ''' <summary>
    ''' Principal square root: the real part is ≥ 0, and the imaginary sign follows the input's.
    ''' Zero returns zero. A negative real gives a pure imaginary root, e.g. −4 → 2i.
    ''' </summary>
    Public Function PluralSqrt(ByVal obj As Plural) As Plural
        Dim r As New Plural
        If (obj.isBad) Then
            r.SetBad()
            Return r
        End If
        If (obj.Imag = 0) Then
            If (obj.Real > 0) Then
                r.Real = Sqrt(obj.Real)
            ElseIf (obj.Real < 0) Then
                r.Imag = Sqrt(-obj.Real)
            End If
        Else
            ' Pure imaginary input: √(±bi) = √(|b|/2)·(1 ± i). Example: 2i → 1 + i.
            If (obj.Real = 0) Then
                r.Real = Sqrt(Abs(obj.Imag) / 2.0#)
                If (Math.Sign(obj.Imag) > 0) Then r.Imag = r.Real Else r.Imag = -r.Real
            Else
                ' Uses √((|z| + x)/2) for the real part and √((|z| − x)/2) for the imaginary part,
                ' with |z| from the sum of squares.
                Dim result As Double = obj.Real * obj.Real + obj.Imag * obj.Imag
                result = Sqrt(result)
                r.Real = Sqrt((obj.Real + result) / 2.0#)
                r.Imag = Sqrt((result - obj.Real) / 2.0#)
                If (Math.Sign(obj.Imag) < 0) Then r.Imag = -r.Imag
            End If
        End If
        Return r
    End Function
    ''' <summary>
    ''' acos z = −i·log(z ± √(z² − 1)); IsTrue selects +. Real input in [−1, 1] uses Math.Acos.
    ''' </summary>
    Public Function PluralAcos(ByVal obj As Plural, IsTrue As Boolean) As Plural '输入Acos
        Dim a, c As Plural
        If (obj.isBad) Then
            c = New Plural
            c.SetBad()
            Return c
        End If
        If (obj.Imag = 0) And (Abs(obj.Real) <= 1) Then
            a = New Plural
            a.Real = Acos(obj.Real)
        Else
            c = New Plural
            c.Real = obj.Real ^ 2 - obj.Imag ^ 2 - 1
            c.Imag = obj.Imag * obj.Real
            c.Imag = c.Imag + c.Imag
            c = PluralSqrt(c)
            If IsTrue Then
                c.Imag += obj.Imag
                c.Real += obj.Real
            Else
                c.Imag = obj.Imag - c.Imag
                c.Real = obj.Real - c.Real
            End If
            a = PluralLog(c)
            c.Real = a.Imag
            a.Imag = -a.Real
            a.Real = c.Real
        End If
        Return a
    End Function
    ''' <summary>
    ''' atan z = (1/(2i))·log((1 + iz)/(1 − iz)). Real input always uses Math.Atan, regardless of
    ''' IsTrue.
    ''' </summary>
    Public Function PluralAtan(ByVal obj As Plural, IsTrue As Boolean) As Plural '输入Atan
        Dim c, a As New Plural
        If (obj.isBad) Then
            a = New Plural
            a.SetBad()
            Return a
        End If
        If (obj.Imag = 0) Then
            a.Real = Atan(obj.Real)
        Else
            ' a = 1 − iz and c = 1 + iz.
            a.Real = 1 + obj.Imag
            a.Imag = -obj.Real
            Dim x As Double = obj.Real
            c.Real = 1 - obj.Imag
            c.Imag = x
            a = c / a
            If IsTrue Then
                c = PluralLog(a)
                a.Real = c.Imag / 2
                a.Imag = -c.Real / 2
            Else
                ' −i·log(−√ratio). log(−w) differs from log w by ±iπ, so this differs from the
                ' principal value by ±π.
                c = PluralSqrt(a)
                c.Real = -c.Real
                c.Imag = -c.Imag
                c = PluralLog(c)
                a.Imag = -c.Real
                a.Real = c.Imag
            End If
        End If
        Return a
    End Function

    ''' <summary>
    ''' sinh(x+iy) = sinh x·cos y + i·cosh x·sin y.
    ''' </summary>
    Public Function PluralSinh(ByVal obj As Plural) As Plural '输入Sinh
        Dim a As New Plural
        If (obj.isBad) Then
            a.SetBad()
            Return a
        End If
        If (obj.Imag = 0) Then
            a.Real = Sinh(obj.Real)
        Else
            Dim ChangeCos, ChangeSin As Double
            ChangeCos = Cos(obj.Imag)
            ChangeSin = Sin(obj.Imag)
            Dim asinh, acosh As Double
            asinh = Math.Exp(obj.Real)
            acosh = Math.Exp(-obj.Real)
            a.Real = ChangeCos * (asinh - acosh) / 2
            a.Imag = ChangeSin * (asinh + acosh) / 2
        End If
        Return a
    End Function
    ''' <summary>
    ''' cosh(x+iy) = cosh x·cos y + i·sinh x·sin y.
    ''' </summary>
    Public Function PluralCosh(ByVal obj As Plural) As Plural '输入Cosh
        Dim a As New Plural
        If (obj.isBad) Then
            a.SetBad()
            Return a
        End If
        If (obj.Imag = 0) Then
            a.Real = Cosh(obj.Real)
        Else
            Dim ChangeCos, ChangeSin As Double
            ChangeCos = Cos(obj.Imag)
            ChangeSin = Sin(obj.Imag)
            Dim asinh, acosh As Double
            asinh = Math.Exp(obj.Real)
            acosh = Math.Exp(-obj.Real)
            a.Real = ChangeCos * (asinh + acosh) / 2
            a.Imag = ChangeSin * (asinh - acosh) / 2
        End If
        Return a
    End Function
    ''' <summary>
    ''' tanh z = sinh z / cosh z, with the same |x| &gt; 40 scaling as PluralTan. The local sinh and
    ''' cosh hold scaled e^x and e^(−x).
    ''' </summary>
    Public Function PluralTanh(ByVal obj As Plural) As Plural '输入Tanh
        Dim a As New Plural
        If (obj.isBad) Then
            a.SetBad()
            Return a
        End If
        If (obj.Imag = 0) Then
            a.Real = Tanh(obj.Real)
        Else
            Dim ChangeCos, ChangeSin As Double
            ChangeCos = Cos(obj.Imag)
            ChangeSin = Sin(obj.Imag)
            Dim sinh, cosh As Double

            If (obj.Real > 40) Then
                sinh = 1
                cosh = Math.Exp(-obj.Real - obj.Real)
            ElseIf obj.Real < -40 Then
                sinh = Math.Exp(obj.Real + obj.Real)
                cosh = 1
            Else
                sinh = Math.Exp(obj.Real)
                cosh = Math.Exp(-obj.Real)
            End If
            a.Real = ChangeCos * (sinh - cosh)
            a.Imag = ChangeSin * (sinh + cosh)
            Dim c As New Plural
            c.Real = ChangeCos * (sinh + cosh)
            c.Imag = ChangeSin * (sinh - cosh)
            a = a / c
        End If
        Return a
    End Function
    ''' <summary>
    ''' Returns z/|z|. Zero returns zero, and a purely real or purely imaginary input returns the
    ''' plain sign of its nonzero part.
    ''' </summary>
    Public Function PluralSign(ByVal obj As Plural) As Plural '输入Sign
        Dim a As New Plural
        If (obj.isBad) Then
            a.SetBad()
            Return a
        End If
        If (obj.Imag = 0) Then
            a.Real = Math.Sign(obj.Real)
        ElseIf obj.Real = 0 Then
            a.Imag = Math.Sign(obj.Imag)
        Else
            Dim cc As Double = Math.Sqrt(obj.Real ^ 2 + obj.Imag ^ 2)
            a.Real = obj.Real / cc
            a.Imag = obj.Imag / cc
        End If
        Return a
    End Function

    ''' <summary>
    ''' asinh z = log(z ± √(z² + 1)); IsTrue selects +. b.Imag is doubled to 2xy.
    ''' </summary>
    Public Function PluralAsinh(ByVal obj As Plural, IsTrue As Boolean) As Plural '输入PluralAsinh
        Dim a, b As New Plural
        If (obj.isBad) Then
            b.SetBad()
            Return b
        End If
        b.Imag = obj.Imag * obj.Real
        b.Imag += +b.Imag
        b.Real = obj.Real ^ 2 - obj.Imag ^ 2 + 1
        b = PluralSqrt(b)
        If IsTrue Then
            a.Real = obj.Real + b.Real
            a.Imag = obj.Imag + b.Imag
        Else
            a.Real = obj.Real - b.Real
            a.Imag = obj.Imag - b.Imag
        End If
        a = PluralLog(a)
        Return a
    End Function
    ''' <summary>
    ''' acosh z = log(z ± √(z² − 1)); IsTrue selects +.
    ''' </summary>
    Public Function PluralAcosh(ByVal obj As Plural, IsTrue As Boolean) As Plural '输入Acosh
        Dim b As New Plural
        If (obj.isBad) Then
            b.SetBad()
            Return b
        End If
        b.Imag = obj.Imag * obj.Real
        b.Imag += +b.Imag
        b.Real = obj.Real ^ 2 - obj.Imag ^ 2 - 1
        b = PluralSqrt(b)

        If IsTrue Then
            b.Real += obj.Real
            b.Imag += obj.Imag
        Else
            b.Real = obj.Real - b.Real
            b.Imag = obj.Imag - b.Imag
        End If
        Return PluralLog(b)
    End Function
    ''' <summary>
    ''' atanh z = ½·log((1 + z)/(1 − z)). The other branch uses log(−√ratio), which differs from the
    ''' principal value by ±iπ.
    ''' </summary>
    Public Function PluralAtanh(ByVal obj As Plural, IsTrue As Boolean) As Plural '输入Atanh
        Dim a, b As New Plural
        If (obj.isBad) Then
            a.SetBad()
            Return a
        End If
        a.Real = 1 - obj.Real
        a.Imag = -obj.Imag
        b.Real = obj.Real + 1
        b.Imag = obj.Imag
        b = b / a
        If IsTrue Then
            a = PluralLog(b)
            a.Real /= 2
            a.Imag /= 2
        Else
            b = PluralSqrt(b)
            b.Real = -b.Real
            b.Imag = -b.Imag
            a = PluralLog(b)
        End If
        Return a
    End Function


    ''' <summary>
    ''' Chi(z) = log z + a constant + ∫₀^z (cosh t − 1)/t dt along the straight segment from 0. The
    ''' integral uses 2000 equal panels, with two Gauss points per panel at the midpoint ± k/√3.
    ''' These interior points never land on t = 0.
    ''' </summary>
    Public Function PluralChi(ByVal obj As Plural) As Plural
        If (obj.isBad) Then
            Dim bad As New Plural
            bad.SetBad()
            Return bad
        End If
        Dim r, a, b, c, k, d, sum As New Plural
        If (obj.Real = 0) And (obj.Imag = 0) Then Return r
        Dim Loop_ As Integer = 2000
        a.Real = obj.Real
        a.Imag = obj.Imag
        b.Real = obj.Real / 2000
        b.Imag = obj.Imag / 2000
        k.Imag = b.Imag / 2
        k.Real = b.Real / 2
        c.Real = k.Real / 1.73205080756888
        c.Imag = k.Imag / 1.73205080756888
        While Loop_ > 0
            Loop_ -= 1
            r.Real = d.Real + k.Real + c.Real
            r.Imag = d.Imag + k.Imag + c.Imag
            a = PluralCosh(r)
            a.Real -= 1
            a = a / r
            sum.Real += a.Real
            sum.Imag += a.Imag
            r.Real = d.Real + k.Real - c.Real
            r.Imag = d.Imag + k.Imag - c.Imag
            a = PluralCosh(r)
            a.Real -= 1
            a = a / r
            sum.Real += a.Real
            sum.Imag += a.Imag
            d.Real += b.Real
            d.Imag += b.Imag
        End While
        ' Each panel's two samples are weighted by half the panel width, hence the product with b
        ' and the halving.
        sum *= b
        sum.Real /= 2
        sum.Imag /= 2
        a = PluralLog(obj)
        sum.Real += (a.Real + 0.5772156649015329)
        sum.Imag += a.Imag
        Return sum
    End Function
    ''' <summary>
    ''' Evaluates Chi at i·z (x+iy → −y+ix), then subtracts a fixed amount from the imaginary part.
    ''' </summary>
    Public Function PluralCi(ByVal obj As Plural) As Plural
        If (obj.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim r As New Plural
        r.Real = -obj.Imag
        r.Imag = obj.Real
        r = PluralChi(r)
        r.Imag -= 1.5707963267949
        Return r
    End Function
    ''' <summary>
    ''' Shi(z) = ∫₀^z sinh t / t dt, with the same 2000-panel two-point rule as PluralChi. Zero
    ''' returns zero directly.
    ''' </summary>
    Public Function PluralShi(ByVal obj As Plural) As Plural
        If (obj.isBad) Then
            Dim bad As New Plural
            bad.SetBad()
            Return bad
        End If
        Dim r, a, b, c, k, d, sum As New Plural
        If (obj.Real = 0) And (obj.Imag = 0) Then Return r
        Dim Loop_ As Integer = 2000
        a.Real = obj.Real
        a.Imag = obj.Imag
        b.Real = obj.Real / 2000
        b.Imag = obj.Imag / 2000
        k.Imag = b.Imag / 2
        k.Real = b.Real / 2
        c.Real = k.Real / 1.73205080756888
        c.Imag = k.Imag / 1.73205080756888
        While Loop_ > 0
            Loop_ -= 1
            r.Real = d.Real + k.Real + c.Real
            r.Imag = d.Imag + k.Imag + c.Imag
            a = PluralSinh(r) / r
            sum.Real += a.Real
            sum.Imag += a.Imag
            r.Real = d.Real + k.Real - c.Real
            r.Imag = d.Imag + k.Imag - c.Imag
            a = PluralSinh(r) / r
            sum.Real += a.Real
            sum.Imag += a.Imag
            d.Real += b.Real
            d.Imag += b.Imag
        End While
        sum *= b
        sum.Real /= 2
        sum.Imag /= 2
        Return sum
    End Function
    ''' <summary>
    ''' Si(z) = −i·Shi(iz): r = iz, then −i·(u + iv) = v − iu.
    ''' </summary>
    Public Function PluralSi(ByVal obj As Plural) As Plural
        If (obj.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim r As New Plural
        r.Imag = obj.Real
        r.Real = -obj.Imag
        r = PluralShi(r)
        Dim c As Double = r.Real
        r.Real = r.Imag
        r.Imag = -c
        Return r
    End Function
    ''' <summary>
    ''' math_erfz writes the two parts of the result into r by reference.
    ''' </summary>
    Public Function PluralErf(obj As Plural) As Plural
        Dim r As New Plural
        If obj.isBad Then
            r.SetBad()
        Else
            math_erfz(obj.Real, obj.Imag, r.Real, r.Imag)
        End If
        Return r
    End Function
    ''' <summary>
    ''' log Γ(z) from a six-term series: log(C·ser/z) − b, where b = (z + 5.5) − (z + 0.5)·log(z +
    ''' 5.5) and C is the factor applied to ser.
    ''' </summary>
    Public Function PluralGammln(value As Plural) As Plural
        If (value.isBad) Then
            Dim bad As New Plural
            bad.SetBad()
            Return bad
        End If
        Dim v, parma, b, c, h, ser As New Plural
        Dim j As Integer
        Dim cof As Double() = {76.18009172947146, -86.50532032941678, 24.01409824083091, -1.231739572450155, 1.208650973866179E-03, -5.395239384953E-06}
        If value.Real < 0 And Not (value.Imag = 0 And value.Real = Math.Floor(value.Real)) Then
            ' The series holds for Re z > 0; left of it, log Γ(z) = log(π/sin(πz)) − log Γ(1 − z).
            ' The poles at the negative integers stay with the series, which gives ∞ there.
            v.Real = 1 - value.Real
            v.Imag = -value.Imag
            Return PluralLog(Math.PI / PluralSin(Math.PI * value)) - PluralGammln(v)
        End If
        v.Real = value.Real
        v.Imag = value.Imag
        b.Real = value.Real + 5.5
        b.Imag = value.Imag
        h = PluralLog(b)
        parma.Real = value.Real + 0.5
        parma.Imag = value.Imag
        parma = h * parma
        b.Real -= parma.Real
        b.Imag -= parma.Imag
        ser.Real = 1.000000000190015
        ' h is reused to hold each coefficient as a real value, so the imaginary part left from
        ' the logarithm is cleared.
        h.Imag = 0
        For j = 0 To 5
            ' v runs through z+1 … z+6, one value per coefficient.
            v.Real += 1
            h.Real = cof(j)
            parma = h / v
            ser.Real += parma.Real
            ser.Imag += parma.Imag
        Next j
        ser.Real *= 2.5066282746310007
        ser.Imag *= 2.5066282746310007
        h = ser / value
        v = PluralLog(h)
        v.Real -= b.Real
        v.Imag -= b.Imag
        Return v
    End Function
    ''' <summary>
    ''' a holds the same base constant as PluralExp, so this matches PluralExp(PluralGammln(z)).
    ''' </summary>
    Public Function PluralGamma(Value As Plural) As Plural
        Dim y, a, b As New Plural
        If Value.isBad Then
            y.SetBad()
        Else
            a.Real = Math.E
            b = PluralGammln(Value)
            y = a ^ b
        End If
        Return y
    End Function
    ''' <summary>
    ''' Ei(z) = constant + log z + Σ zᵏ/(k·k!) for k ≥ 1. z = 0 returns −∞ through the widening
    ''' conversion.
    ''' </summary>
    Public Function PluralEi(a As Plural) As Plural '指数积分
        If (a.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim r As Plural
        If (a.Real = 0) And (a.Imag = 0) Then Return Double.NegativeInfinity
        r = PluralLog(a)
        If a.Imag = 0 Then r.Imag = 0   ' real on the real axis (log|x|), the mean of both sides of the cut
        r.Real += 0.5772156649015329
        Dim item1 As New Plural With {.Real = a.Real, .Imag = a.Imag}
        Dim item2 As New Plural With {.Real = a.Real, .Imag = a.Imag}
        Dim item As New Plural
        Dim i1, i2 As Double
        i1 = 1
        i2 = 1
        ' Ends when both parts of the next term are at most 1e−11; that term is not added. For
        ' large |z| the terms grow before they shrink, so the loop can run long.
        While (Abs(item1.Real) > (1.0E-11) Or Abs(item1.Imag) > (1.0E-11))
            r.Real += item1.Real
            r.Imag += item1.Imag
            item2 *= a
            i1 += 1
            i2 *= i1
            ' item = k·k!; for k = 3, i2 = 6 and item = 18. Once k! overflows, the next term is 0
            ' or NaN, and the test fails either way.
            item.Real = i1 * i2
            item1 = item2 / (item)
        End While
        Return r
    End Function
    ''' <summary>
    ''' Digamma ψ(z). Re z ≥ 7 and Re z ≤ −7 use the asymptotic series directly. For 0.1 &lt; Re z
    ''' &lt; 7, ψ(z) = ψ(z + n) − Σ 1/(z + k) shifts upward. For −7 &lt; Re z ≤ 0.1, ψ(z) = ψ(z − n)
    ''' + Σ 1/(z − k) shifts downward to Re ≤ −7.
    ''' </summary>
    Public Function PluralDiffGamma(x As Plural) As Plural
        '本程序的演算用到Bernoulli numbers
        If (x.isBad) Then
            Dim j As New Plural
            j.SetBad()
            Return j
        End If
        Dim s, a, c, d, tmp As New Plural
        If (x.Real < 7) Then    '-----------------------------↓方向修正↓
            tmp.Real = 1
            a.Real = x.Real
            a.Imag = x.Imag
            If (x.Real > 0.1) Then '迭代法:不用逆代
                ' Example z = 2.5: the loop adds 1/2.5 … 1/6.5, and the result is ψ(7.5) minus
                ' that sum.
                While (a.Real < 7)
                    c = tmp / a
                    s.Imag += c.Imag
                    s.Real += c.Real
                    a.Real += 1
                End While
                c = PluralDiffGamma(a)
                s.Real = c.Real - s.Real
                s.Imag = c.Imag - s.Imag
                Return s
            ElseIf (x.Real > -7) Then  '迭代法:必须逆代
                a.Real -= 1
                While (a.Real > -7)
                    c = tmp / a
                    s.Real += c.Real
                    s.Imag += c.Imag
                    a.Real -= 1
                End While
                c = tmp / a
                s.Real += c.Real
                s.Imag += c.Imag
                c = PluralDiffGamma(a)
                s.Real += c.Real
                s.Imag += c.Imag
                Return s
            End If
        End If     '----------------------------------↑方向修正↑
        s = PluralLog(x)
        ' a = z² and d = z^(2k). Each term is its coefficient divided by d, with the sign set by
        ' += or −=.
        a = x * x
        tmp.Real = 0.5
        c = tmp / x
        s.Real -= c.Real
        s.Imag -= c.Imag
        d.Imag = a.Imag
        d.Real = a.Real
        tmp.Real = 0.08333333333333333
        c = tmp / d
        s.Real -= c.Real
        s.Imag -= c.Imag
        d *= a
        tmp.Real = 0.008333333333333333
        c = tmp / d
        s.Real += c.Real
        s.Imag += c.Imag
        d *= a
        tmp.Real = 0.003968253968253968
        c = tmp / d
        s.Real -= c.Real
        s.Imag -= c.Imag
        d *= a
        tmp.Real = 0.004166666666666667
        c = tmp / d
        s.Real += c.Real
        s.Imag += c.Imag
        d *= a
        tmp.Real = 0.007575757575757576
        c = tmp / d
        s.Real -= c.Real
        s.Imag -= c.Imag
        d *= a
        tmp.Real = 0.021092796092796094
        c = tmp / d
        s.Real += c.Real
        s.Imag += c.Imag
        d *= a
        tmp.Real = 0.08333333333333333
        c = tmp / d
        s.Real -= c.Real
        s.Imag -= c.Imag
        d *= a
        tmp.Real = 0.4432598039215686
        c = tmp / d
        s.Real += c.Real
        s.Imag += c.Imag
        d *= a
        tmp.Real = 3.0539543302701198
        c = tmp / d
        s.Real -= c.Real
        s.Imag -= c.Imag
        d *= a
        tmp.Real = 26.456212121212122
        c = tmp / d
        s.Real += c.Real
        s.Imag += c.Imag
        d *= a
        tmp.Real = -281.46014492753625
        c = tmp / d
        s.Real += c.Real
        s.Imag += c.Imag
        d *= a
        tmp.Real = 3607.5105463980462
        c = tmp / d
        s.Real += c.Real
        s.Imag += c.Imag
        d *= a
        tmp.Real = -54827.583333333336
        c = tmp / d
        s.Real += c.Real
        s.Imag += c.Imag
        d *= a
        tmp.Real = 974936.8238505747
        c = tmp / d
        s.Real += c.Real
        s.Imag += c.Imag
        d *= a
        tmp.Real = -20052695.79668808
        c = tmp / d
        s.Real += c.Real
        s.Imag += c.Imag
        Return s
    End Function
    ''' <summary>
    ''' Dawson's integral: v1 = iz, r = −i·erf(iz) times a constant, then divided by e^(z²). A bad
    ''' input returns the bad v1.
    ''' </summary>
    Public Function PluralDawsonIntegral(x As Plural) As Plural
        Dim r, v1, v2 As New Plural
        If x.isBad Then
            v1.SetBad()
        Else
            v1.Real = -x.Imag
            v1.Imag = x.Real
            v2 = PluralErf(v1)
            r.Real = v2.Imag * 0.886226925452758
            r.Imag = -v2.Real * 0.886226925452758
            v1 = x * x
            v2 = PluralExp(v1)
            v1 = r / v2
        End If
        Return v1
    End Function
    ''' <summary>
    ''' ker or kei: K_v(z·y)·y^(−2v), where y has equal real and imaginary parts and modulus 1.
    ''' IsKer False moves the imaginary part into Real, and Imag is always cleared. IsKer is not
    ''' written.
    ''' </summary>
    Public Function PluralKelvin_KerOrKei(v As Plural, z As Plural, LoopN As Plural, ByRef IsKer As Boolean) As Plural
        If (v.isBad Or z.isBad) Then
            Dim r As New Plural
            r.SetBad()
            Return r
        End If
        Dim y, b, d, e As New Plural
        y.Real = 0.707106781186548
        y.Imag = 0.707106781186548
        b = z * y
        d.Real = -v.Real - v.Real
        d.Imag = -v.Imag - v.Imag
        e = y ^ d
        y = PluralBesselK(v, b, LoopN)
        d = y * e
        If Not IsKer Then d.Real = d.Imag
        d.Imag = 0
        Return d
    End Function
    ''' <summary>
    ''' C(m, n) = exp(lnΓ(m+1) − lnΓ(n+1) − lnΓ(m−n+1)), so non-integer and complex arguments are
    ''' accepted. Example: C(5, 2) = exp(ln 120 − ln 2 − ln 6) = 10.
    ''' </summary>
    Public Function PluralBinomial(ByVal m As Plural, ByVal n As Plural) As Plural '输入二项式系数C(m,n)
        Dim r, a, b As New Plural
        If (m.isBad Or m.isBad) Then
            r.SetBad()
            Return r
        End If
        a.Real = m.Real + 1
        a.Imag = m.Imag
        r = PluralGammln(a)
        a.Real = n.Real + 1
        a.Imag = n.Imag
        b = PluralGammln(a)
        r.Real -= b.Real
        r.Imag -= b.Imag
        a.Real = m.Real - n.Real + 1
        a.Imag = m.Imag - n.Imag
        b = PluralGammln(a)
        r.Real -= b.Real
        r.Imag -= b.Imag
        r = PluralExp(r)
        Return r
    End Function
    ''' <summary>
    ''' Type_ 3 uses math_invErf(a), 1 uses math_InverseRUpperIncompleteGamma(a, b), and 2 uses
    ''' ClassMatrix.InverseBeta(a, b, p). A non-real argument that the chosen type reads returns
    ''' Nothing.
    ''' </summary>
    Public Function PluralInverseFunction(ByRef a As Plural, ByRef b As Plural, ByRef p As Plural, ByRef Type_ As UInt32) As Plural
        If a.isBad OrElse (b IsNot Nothing AndAlso b.isBad) OrElse (p IsNot Nothing AndAlso p.isBad) Then
            Dim dd As New Plural
            dd.SetBad()
            Return dd
        End If
        Dim temp As New ClassMatrix
        If a.Imag <> 0 Then Return Nothing
        Dim re As New Plural
        If Type_ = 3 Then
            re.Real = math_invErf(a.Real)
        Else
            If b.Imag <> 0 Then Return Nothing
            If Type_ = 1 Then
                re.Real = math_InverseRUpperIncompleteGamma(a.Real, b.Real)
            ElseIf Type_ = 2 Then
                If p.Imag <> 0 Then Return Nothing
                re.Real = temp.InverseBeta(a.Real, b.Real, p.Real)
            End If
        End If
        ' A result of exactly 0 comes back as Nothing. This includes any Type_ outside 1–3, which
        ' leaves re untouched.
        If re.Real = 0 Then Return Nothing
        Return re

    End Function
    ''' <summary>
    ''' Riemann zeta. Real s within 1e−14 of 1 gives +∞, and s near 0 gives −0.5. For Re s ≥ 0.5 the
    ''' alternating series is summed in pairs and divided by 1 − 2^(1−s). Otherwise the reflection
    ''' formula maps to ζ(1 − s).
    ''' </summary>
    Public Function PluralZeta(x As Plural) As Plural
        Dim y, v, a, temp, temp1, temp2, sum As New Plural
        If x.isBad Then
            sum.SetBad()
            Return sum
        End If
        If Math.Abs(x.Imag) < 0.000000000001 Then
            If Math.Abs(x.Real - 1) < 0.00000000000001 Then
                sum.Real = Double.PositiveInfinity
                Return sum
            ElseIf Math.Abs(x.Real) < 0.0000000001 Then
                sum.Real = -0.5
                Return sum
            End If
        End If
        If (x.Real >= 0.5) Then
            y.Real = 1
            a.Real = 1
            ' Stops once a pair is 1e−10 or less; half the next term then stands for the rest.
            While (Math.Abs(a.Real) + Math.Abs(a.Imag) > 0.0000000001)
                temp1 = y ^ x
                y.Real += 1
                temp2 = y ^ x
                y.Real += 1
                temp = temp1 * temp2
                a.Real = temp2.Real - temp1.Real
                a.Imag = temp2.Imag - temp1.Imag
                ' One pair: 1/n^s − 1/(n+1)^s = ((n+1)^s − n^s)/(n^s·(n+1)^s). For s = 2, n = 1:
                ' (4 − 1)/4 = 0.75.
                a = a / temp
                sum.Real += a.Real
                sum.Imag += a.Imag
            End While
            sum += 0.5 / (y ^ x)
            y.Real = 2
            a.Real = 1 - x.Real
            a.Imag = -x.Imag
            temp2 = y ^ a
            temp2.Real = 1 - temp2.Real
            temp2.Imag = -temp2.Imag
            temp = sum / temp2
            Return temp
        Else
            ' ζ(s) = 2^s·π^(s−1)·sin(πs/2)·Γ(1 − s)·ζ(1 − s). Here Re(1 − s) > 0.5, so the
            ' recursive call takes the series branch.
            y.Real = 1 - x.Real
            y.Imag = -x.Imag
            sum = PluralZeta(y)
            a = PluralGamma(y)
            temp = sum * a
            y.Real = x.Real * (System.Math.PI / 2)
            y.Imag = x.Imag * (System.Math.PI / 2)
            a = PluralSin(y)
            temp1 = a * temp
            y.Real = 2
            y.Imag = 0
            a = y ^ x
            temp = a * temp1
            y.Real = System.Math.PI
            a.Real = x.Real - 1
            a.Imag = x.Imag
            temp1 = y ^ a
            sum = temp1 * temp
            Return sum
        End If
    End Function
    ''' <summary>
    ''' Raises the base constant with the power operator, so real x goes through FormNumber.MyPow
    ''' and complex x through the polar form.
    ''' </summary>
    Public Function PluralExp(x As Plural) As Plural
        If (x.isBad) Then
            Dim parma As New Plural
            parma.SetBad()
            Return parma
        End If
        Dim ss As New Plural
        ss.Real = Math.E
        ss = ss ^ x
        Return ss
    End Function
    ''' <summary>
    ''' S(z) = (0.25 + 0.25i)·(d − i·e), where d = erf((1 + i)·c·z), e = erf((1 − i)·c·z), and c is
    ''' the constant set in b.
    ''' </summary>
    Public Function PluralFresnelSineIntegral(x As Plural) As Plural
        Dim re, b, c, d As New Plural
        If (x.isBad) Then
            re.SetBad()
            Return re
        End If
        b.Imag = 0.886226925452758
        b.Real = 0.886226925452758
        c = x * b
        d = PluralErf(c)
        b.Imag = -0.886226925452758
        c = x * b
        b = PluralErf(c)
        ' −i·e adds e.Imag to the real part and subtracts e.Real from the imaginary part.
        c.Imag = d.Imag - b.Real
        c.Real = d.Real + b.Imag
        b.Real = 0.25
        b.Imag = 0.25
        re = b * c
        Return re
    End Function
    ''' <summary>
    ''' C(z) = (0.25 − 0.25i)·(d + i·e), with the same d and e as the sine integral.
    ''' </summary>
    Public Function PluralFresnelCosineIntegral(x As Plural) As Plural
        Dim re, b, c, d As New Plural
        If (x.isBad) Then
            re.SetBad()
            Return re
        End If
        b.Imag = 0.886226925452758
        b.Real = 0.886226925452758
        c = x * b
        d = PluralErf(c)
        b.Imag = -0.886226925452758
        c = x * b
        b = PluralErf(c)
        c.Imag = d.Imag + b.Real
        c.Real = d.Real - b.Imag
        b.Real = 0.25
        b.Imag = -0.25
        re = b * c
        Return re
    End Function
    ''' <summary>
    ''' li(z) = Ei(log z); li(0) = 0, where log z has no value.
    ''' </summary>
    Public Function PluralLogarithmicIntegral(x As Plural) As Plural
        If (x.isBad) Then
            Dim re As New Plural
            re.SetBad()
            Return re
        End If
        Dim y As Plural
        y = PluralLog(x)
        If y Is Nothing Then Return New Plural
        y = PluralEi(y)
        Return y
    End Function

    ''' <summary>
    ''' Complete elliptic integral of the first kind for modulus x: the AGM of 1 and √(1 − x²), then
    ''' a constant divided by the mean. At least 42 passes run before the 1e−10 test, and at most
    ''' 500.
    ''' </summary>
    Public Function PluralEllipticIntegralK(x As Plural) As Plural
        If (x.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim i As Integer = 0
        Dim a, b, temp, temp1 As New Plural
        a.Real = 1
        temp = x * x
        temp.Real = 1 - temp.Real
        temp.Imag = -temp.Imag
        temp1 = PluralSqrt(temp)
        While (i < 500)
            temp.Real = (a.Real + temp1.Real) / 2
            temp.Imag = (a.Imag + temp1.Imag) / 2
            b = a * temp1
            temp1 = PluralSqrt(b)
            ' This must be a copy: temp is rewritten field by field on the next pass. "a = temp"
            ' would make them one object, so the arithmetic mean would change under the loop.
            a.CloneFrom(temp)
            If i > 40 And Math.Abs(a.Real - temp1.Real) + Math.Abs(a.Imag - temp1.Imag) < 0.0000000001 Then Exit While
            i += 1
        End While
        temp.Real = 1.5707963267949
        temp.Imag = 0
        temp1 = temp / a
        Return temp1
    End Function
    Public Function PluralEllipticIntegralE(k As Plural) As Plural
        If (k.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim i As Integer = 0
        Dim ampl As Double
        ' b holds twice (1 − k²/2 − Σ 2^(n−1)·cₙ²) with cₙ = (a − g)/2, so pass n subtracts
        ' 2^(n−2)·(a − g)²: weights 0.5, 1, 2, …
        ampl = 0.5
        Dim a, b, e, temp, temp1, temp2 As New Plural
        a.Real = 1
        temp = k * k
        temp.Real = 1 - temp.Real
        temp.Imag = -temp.Imag
        temp1 = PluralSqrt(temp)
        temp2.Real = k.Real
        temp2.Imag = k.Imag
        temp = temp2 * temp2
        b.Real = 2 - temp.Real
        b.Imag = -temp.Imag
        While (i < 500)
            temp2.Real = a.Real - temp1.Real
            temp2.Imag = a.Imag - temp1.Imag
            temp = temp2 * temp2
            b.Real -= temp.Real * ampl
            b.Imag -= temp.Imag * ampl
            ampl += ampl
            temp.Real = (a.Real + temp1.Real) / 2
            temp.Imag = (a.Imag + temp1.Imag) / 2
            e = a * temp1
            temp1 = PluralSqrt(e)
            a.CloneFrom(temp)
            If i > 40 And Math.Abs(temp2.Real) + Math.Abs(temp2.Imag) < 0.0000000001 Then Exit While
            i += 1
        End While
        b.Real *= 0.785398163397448
        b.Imag *= 0.785398163397448
        temp1 = b / a
        Return temp1
    End Function
    ''' <summary>
    ''' Carlson form. With c = 1/sin²z, F = R_F(c − 1, c − k², c). This equals sin z·R_F(cos²z, 1 −
    ''' k² sin²z, 1) because R_F scales as λ^(−1/2).
    ''' </summary>
    Public Function PluralIncompleteEllipticIntegralF(z As Plural, k As Plural) As Plural
        If z.isBad Or k.isBad Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim c, s, s1, yy As New Plural
        c = PluralSin(z)
        s = c * c
        s1.Real = 1
        yy = s1 / s
        s1 = k * k
        c.Real = yy.Real - 1
        c.Imag = yy.Imag
        s.Real = yy.Real - s1.Real
        s.Imag = yy.Imag - s1.Imag
        s1 = PluralEllipticRF(c, s, yy)
        Return s1
    End Function
    ''' <summary>
    ''' √z/3·[I_(−1/3)(ζ) + sign·I_(1/3)(ζ)], ζ = (2/3)z^(3/2), for |arg z| &lt; π/3: Ai (sign −1), or
    ''' Bi (sign 1, times √3).
    ''' </summary>
    Private Function AiryI(z As Plural, sign As Integer) As Plural
        Dim zeta As Plural = PluralSqrt(z) * z * (2.0# / 3.0#)
        Dim r As Plural = PluralSqrt(z) / 3 * (PluralBesselI(New Plural(-1.0# / 3.0#, 0), zeta, Nothing) + sign * PluralBesselI(New Plural(1.0# / 3.0#, 0), zeta, Nothing))
        Return If(sign = 1, r * Math.Sqrt(3), r)
    End Function
    ''' <summary>
    ''' Ai(z) = (√(−z)/3)·[J_(−1/3)(ζ) + J_(1/3)(ζ)], with ζ = (2/3)(−z)^(3/2).
    ''' </summary>
    Public Function PluralAiryAi(z As Plural) As Plural
        Dim parma, parma0, b, zp, b1 As New Plural
        If z.isBad Then
            parma.SetBad()
            Return parma
        End If
        ' For Re z > 102 zero is returned. At z = 102, (2/3)·z^1.5 ≈ 687, so the true value is of
        ' order e^(−687).
        If z.Real > 102.0# Then
            Return parma
        End If
        ' the J form below needs |arg(−z)| ≤ 2π/3; nearer the positive axis the I form (AiryI)
        If Math.Abs(Math.Atan2(z.Imag, z.Real)) < Math.PI / 3 Then Return AiryI(z, -1)
        parma.Real = -z.Real
        parma.Imag = -z.Imag
        b1.Real = 1.5

        b1 = parma ^ b1

        b1.Real *= 2.0# / 3.0#
        b1.Imag *= 2.0# / 3.0#
        parma0 = PluralBesselJ(-1.0# / 3.0#, b1)

        zp = PluralBesselJ(1.0# / 3.0#, b1)
        parma0.Real += zp.Real
        parma0.Imag += zp.Imag
        b1 = PluralSqrt(parma)
        b1.Real /= 3
        b1.Imag /= 3
        Return parma0 * b1
    End Function
    ''' <summary>
    ''' Bi(z) = √(−z)/√3·[J_(−1/3)(ζ) − J_(1/3)(ζ)], with ζ as in PluralAiryAi. There is no cut-off
    ''' for large Re z.
    ''' </summary>
    Public Function PluralAiryBi(z As Plural) As Plural
        Dim parma, parma0, b, zp, b1, ret3 As New Plural
        If z.isBad Then
            parma.SetBad()
            Return parma
        End If
        ' as in PluralAiryAi: Bi = √(z/3)·[I_(−1/3)(ζ) + I_(1/3)(ζ)] near the positive axis
        If Math.Abs(Math.Atan2(z.Imag, z.Real)) < Math.PI / 3 Then Return AiryI(z, 1)
        parma.Real = -z.Real
        parma.Imag = -z.Imag
        b1.Real = 1.5

        b1 = parma ^ b1

        b1.Real *= 2.0# / 3.0#
        b1.Imag *= 2.0# / 3.0#
        parma0 = PluralBesselJ(-1.0# / 3.0#, b1)

        zp = PluralBesselJ(1.0# / 3.0#, b1)
        parma0.Real -= zp.Real
        parma0.Imag -= zp.Imag
        b1 = PluralSqrt(parma)
        b1.Real /= 1.73205080756888
        b1.Imag /= 1.73205080756888
        ret3 = parma0 * b1

        Return ret3
    End Function

    ''' <summary>
    ''' Instance method on Me. Integrates log t/(1 − t) along the straight segment from 1 to this
    ''' value, using num panels with two Gauss points each. num is 1000 when |Re| + |Im| &lt; 10,
    ''' 100 per unit below 10000 (e.g. 50 → 5000), and 1000000 otherwise.
    ''' </summary>
    Public Function PluralDilogarithmIntegral() As Plural
        Dim r As New Plural
        If (isBad) Then
            r.SetBad()
            Return r
        End If
        Dim s, i, di, ws, digi, lg, si, q As New Plural
        Dim n As Double
        Dim num As Integer
        n = Math.Abs(Real) + Math.Abs(Imag)
        If n < 10 Then
            num = 1000
        ElseIf n < 10000 Then
            num = CInt(n * 100)
        Else
            num = 1000000
        End If
        digi.Real = (Real - 1) / num
        digi.Imag = Imag / num
        di.Real = digi.Real / 2
        di.Imag = digi.Imag / 2
        ws.Real = di.Real / 1.732050807568877
        ws.Imag = di.Imag / 1.732050807568877
        i.Real = 1
        While (num > 0)
            num -= 1
            s.Real = i.Real + di.Real + ws.Real
            s.Imag = i.Imag + di.Imag + ws.Imag
            lg = PluralLog(s)
            ' t = 0 makes PluralLog return Nothing, and t = 1 makes the divisor zero. Such samples
            ' are skipped.
            If lg IsNot Nothing Then
                si.Real = 1 - s.Real
                si.Imag = -s.Imag
                If Math.Abs(si.Real) + Math.Abs(si.Imag) > 1.0E-100 Then
                    q = lg / si
                    r.Real += q.Real
                    r.Imag += q.Imag
                End If
            End If
            s.Real = i.Real + di.Real - ws.Real
            s.Imag = i.Imag + di.Imag - ws.Imag
            lg = PluralLog(s)
            If lg IsNot Nothing Then
                si.Real = 1 - s.Real
                si.Imag = -s.Imag
                If Math.Abs(si.Real) + Math.Abs(si.Imag) > 1.0E-100 Then
                    q = lg / si
                    r.Real += q.Real
                    r.Imag += q.Imag
                End If
            End If
            i.Real += digi.Real
            i.Imag += digi.Imag

        End While
        r *= digi
        r.Real /= 2
        r.Imag /= 2
        Return r
    End Function

    ''' <summary>
    ''' J_v(z) for real order. |Im z| &gt; 710 returns Nothing, since cosh beyond about 709.8
    ''' exceeds Double's range. |Re z| &lt; 10 uses the power series; larger values use the
    ''' large-argument form with P and Q. A bad z is returned itself.
    ''' </summary>
    Public Function PluralBesselJ(v As Double, z As Plural) As Plural '从这开始真实末端
        Dim a As Double = Math.Abs(z.Real)
        Dim ret, b, c, item, item0, y As New Plural
        Dim k, g As Double
        Dim t As Boolean = False
        If z.isBad Then
            ret.SetBad()
            Return z
        ElseIf Math.Abs(z.Imag) > 710.0# Then
            Return Nothing
        ElseIf a < 10.0# Then
            y.Real = z.Real / 2
            y.Imag = z.Imag / 2
            b = y * y
            ret.Real = 1
            k = 1

            item.Real = 1
            ' Each term is the previous one times (z²/4)/(k(k + v)), with the sign alternating
            ' through t. Stops at a term below 1e−16, a NaN term, or 6000 terms.
            While k < 6000
                g = k * (k + v)
                item0.Real = b.Real / g
                item0.Imag = b.Imag / g
                c = item
                item = item0 * c
                If Double.IsNaN(item.Real) Or Double.IsNaN(item.Imag) Then
                    Exit While
                ElseIf t Then
                    t = False
                    ret.Real += item.Real
                    ret.Imag += item.Imag
                Else
                    t = True
                    ret.Real -= item.Real
                    ret.Imag -= item.Imag
                End If
                If Abs(item.Real) + Abs(item.Imag) < 0.0000000000000001 Then
                    Exit While
                End If
                k += 1
            End While
            item0.Real = v
            item0.Imag = 0

            item = y ^ item0
            item0.Real = v + 1
            y = PluralGamma(item0)
            b = item / y
            item = b * ret
            Return item
        Else
            item0 = PluralBessel_Call_P(v, z)
            ' χ = z − vπ/2 − π/4, and J ≈ constant·(P cos χ − Q sin χ)/√z.
            item.Real = z.Real - (0.5 * Math.PI) * v - Math.PI * 0.25
            item.Imag = z.Imag
            y = PluralCos(item)
            b = PluralSin(item)
            item = y * item0
            item0 = PluralBessel_Call_Q(v, z)
            y = item0 * b
            item.Real -= y.Real
            item.Imag -= y.Imag
            item.Real *= 0.797884560802866
            item.Imag *= 0.797884560802866
            item0 = PluralSqrt(z)
            ret = item / item0
            Return ret
        End If

    End Function
    ''' <summary>
    ''' √(constant/z) times J or Y of order v + ½ (IsType 1 or 2), or the Hankel function (31 first
    ''' kind, 32 second). Any other IsType leaves e at zero, so the result is zero.
    ''' </summary>
    Public Function PluralSphericalBesselJorY(v As Plural, z As Plural, IsType As Integer, LoopN As Plural) As Plural
        If (v.isBad Or z.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim a, e, r As New Plural
        a.Real = 1.5707963267949
        e = a / z
        r = PluralSqrt(e)
        a.Real = v.Real + 0.5
        a.Imag = v.Imag
        If (IsType = 1) Then
            e = PluralBesselJ(a, z, LoopN)
        ElseIf (IsType = 2) Then
            e = PluralBesselY(a, z, LoopN)
        ElseIf (IsType = 31) Then
            e = PluralHankel(a, z, True, LoopN)
        ElseIf (IsType = 32) Then
            e = PluralHankel(a, z, False, LoopN)
        End If
        a = e * r
        Return a
    End Function
    ''' <summary>
    ''' Hyperfactorial, the product of k^k for k = 1 … n, using only the real part rounded half to
    ''' even. n &lt; 1 gives Nothing, and n &gt; 22 gives +∞. Example n = 3: 1·4·27 = 108.
    ''' </summary>
    Public Function PluralHyperFactorial(n As Plural) As Plural
        Dim ir, parma As Double
        parma = Math.Round(n.Real)
        Dim ret As New Plural
        If n.isBad Then
            ret.SetBad()
        Else
            ir = 2
            If parma < 1.0# Then Return Nothing
            If parma > 22 Then
                ret.Real = Double.PositiveInfinity
                Return ret
            ElseIf parma > 10 Then
                ' Adding 0.5 lets the < test include n itself. For n > 10 the product starts from
                ' the stored value and resumes at 12.
                parma += 0.5
                ret.Real = 6.15643845866351E+55
                ir = 12
            Else
                parma += 0.5
                ret.Real = 1.0#
            End If
            While ir < parma
                ret.Real *= FormNumber.MyPow(ir, ir)
                ir += 1
            End While
        End If
        Return ret
    End Function

    ''' <summary>
    ''' P of the large-argument form: 1 − … with term ratio (μ − (4k − 1)²)(μ − (4k − 3)²)/(2k(2k −
    ''' 1)·64z²), μ = 4v². Example: v = 0, k = 1 gives 9/(128z²).
    ''' </summary>
    Private Function PluralBessel_Call_P(v As Double, z As Plural) As Plural
        Dim ii, temp, ret, item, item0, nowtemp As New Plural
        Dim i, vtemp As Double
        Dim t As Boolean = False
        If (z.isBad) Then
            ii.SetBad()
            Return ii
        End If
        vtemp = v * v
        vtemp += vtemp
        ' The two doublings make vtemp = 4v².
        vtemp += vtemp
        nowtemp = z * z
        nowtemp.Real *= 64
        nowtemp.Imag *= 64
        ii.Real = 1
        ret.Real = 1
        i = 1
        While i < 6000
            item.Real = i + i
            item0.Real = item.Real + item.Real
            temp.Real = (vtemp - (item0.Real - 1) ^ 2) * (vtemp - (item0.Real - 3) ^ 2) / (item.Real * (item.Real - 1))
            item.Real = temp.Real * ret.Real
            item.Imag = temp.Real * ret.Imag
            ret = item / nowtemp
            If Double.IsNaN(ret.Real) Or Double.IsNaN(ret.Imag) Then
                Exit While
            ElseIf t Then
                t = False
                ii.Real += ret.Real
                ii.Imag += ret.Imag
            Else
                t = True
                ii.Real -= ret.Real
                ii.Imag -= ret.Imag
            End If
            If Abs(ret.Real) + Abs(ret.Imag) < 0.0000000000000001 Then
                Exit While
            End If
            i += 1
        End While
        Return ii
    End Function

    ''' <summary>
    ''' Q: (μ − 1)/(8z) times a series with term ratio (μ − (4k − 1)²)(μ − (4k + 1)²)/(2k(2k +
    ''' 1)·64z²). Stops on a tiny term, NaN, or 6000 terms.
    ''' </summary>
    Private Function PluralBessel_Call_Q(v As Double, z As Plural) As Plural
        Dim ii, temp, ret, item, item0, nowtemp As New Plural
        Dim i, vtemp As Double
        Dim t As Boolean = False
        If (z.isBad) Then
            ii.SetBad()
            Return ii
        End If
        vtemp = v * v
        vtemp += vtemp
        vtemp += vtemp
        nowtemp = z * z
        nowtemp.Real *= 64
        nowtemp.Imag *= 64
        ii.Real = 1
        ret.Real = 1
        i = 1
        While i < 6000
            item.Real = i + i
            item0.Real = item.Real + item.Real
            temp.Real = (vtemp - (item0.Real - 1) ^ 2) * (vtemp - (item0.Real + 1) ^ 2) / (item.Real * (item.Real + 1))
            item.Real = temp.Real * ret.Real
            item.Imag = temp.Real * ret.Imag
            ret = item / nowtemp
            If Double.IsNaN(ret.Real) Or Double.IsNaN(ret.Imag) Then
                Exit While
            ElseIf t Then
                t = False
                ii.Real += ret.Real
                ii.Imag += ret.Imag
            Else
                t = True
                ii.Real -= ret.Real
                ii.Imag -= ret.Imag
            End If
            If Abs(ret.Real) + Abs(ret.Imag) < 0.0000000000000001 Then
                Exit While
            End If
            i += 1
        End While
        vtemp = (vtemp - 1) / 8
        ii.Real *= vtemp
        ii.Imag *= vtemp
        ret = ii / z
        Return ret
    End Function
    ''' <summary>
    ''' A real z ≥ −1/e (imaginary part within 1e−16 of 0) goes to math_lambertW. Every other
    ''' input solves w·e^w = z through PluralMulLog with 1000 iterations and tolerance 1e−16.
    ''' </summary>
    Public Function PluralLambertW(z As Plural) As Plural
        If Not z.isBad Then
            If System.Math.Abs(z.Imag) < 0.0000000000000001 AndAlso z.Real >= -0.36787944117144233 Then
                Return math_lambertW(z.Real)
            End If
            Return PluralMulLog(z, 1000, 0.0000000000000001)
        End If
        Dim r As New Plural
        r.SetBad()
        Return r
    End Function
    ''' <summary>
    ''' J_v(z) for complex order. Re v ≥ 4 (or z = 0) uses (z/2)^v/Γ(v + ½) times a constant times ∫₀^π
    ''' cos(z cos θ)·sin^(2v)θ dθ. There are n1 panels (LoopN, or 2000 if absent or below 1), each
    ''' sampled at 0.2113 and 0.7887 of its width.
    ''' </summary>
    Public Function PluralBesselJ(v As Plural, z As Plural, LoopN As Plural) As Plural
        If (v.isBad Or z.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim r, c, g As New Plural
        Dim asd, w, err, sum, h As New Plural
        Dim g0, g1, g2, n1, error_ As Double

        ' Below order 4, sin^(2v) is not smooth at 0 and π (singular below 0): the recurrence below.
        If v.Real >= 4 OrElse (z.Real = 0 AndAlso z.Imag = 0) Then
            c.Real = v.Real + v.Real
            c.Imag = v.Imag + v.Imag

            g0 = 0.0#

            If LoopN Is Nothing Then
                n1 = 2000
            Else
                n1 = CInt(LoopN.Real)
                If n1 < 1 Then n1 = 2000
            End If
            error_ = 3.14159265358979 / n1
            g1 = 0.211324865405187 * error_
            g2 = 0.788675134594813 * error_
            While g0 < 3.14159265358979 - error_ / 2   ' n1 panels, none past π by rounding
                h.Real = g0 + g2
                r = PluralSin(h)
                g = PluralCos(h)
                asd = r ^ c
                w = z * g
                g = PluralCos(w)
                err = g * asd
                ' A non-finite sample drops both samples of that panel.
                If Not (Double.IsInfinity(err.Real) Or Double.IsNaN(err.Real) Or Double.IsInfinity(err.Imag) Or Double.IsNaN(err.Imag)) Then
                    h.Real = g0 + g1
                    r = PluralSin(h)
                    g = PluralCos(h)
                    asd = r ^ c
                    w = z * g
                    g = PluralCos(w)
                    w = g * asd
                    If Not Double.IsInfinity(w.Real) And Not Double.IsNaN(w.Real) And Not Double.IsInfinity(w.Imag) And Not Double.IsNaN(w.Imag) Then
                        sum.Real += (err.Real + w.Real)
                        sum.Imag += (err.Imag + w.Imag)
                    End If
                End If
                g0 += error_
            End While
            ' Both samples share one panel width, so the sum is scaled by half the width.
            error_ /= 2
            sum.Real *= error_
            sum.Imag *= error_

            h.Real = z.Real / 2
            h.Imag = z.Imag / 2
            asd = h ^ v
            w = asd * sum
            w.Real *= 0.564189583547757
            w.Imag *= 0.564189583547757
            h.Real = 0.5 + v.Real
            h.Imag = v.Imag
            sum = PluralGamma(h)
            h = w / sum
            Return h
        Else
            Dim r0, w0, c0 As New Plural
            Dim v0 As Long
            ' v0 = round(4 − Re v) puts v + v0 + 1 in [4.5, 5.5], above 4, so both starting values
            ' come from the integral branch. Example: v = −2.3 gives v0 = 6, starting orders 5.7
            ' and 4.7, and seven steps reach −2.3.
            v0 = CLng(4 - v.Real)
            c.Real = v.Real + v0 + 2
            c.Imag = v.Imag '转移到-1到0范围!!
            c0 = PluralBesselJ(c, z, LoopN)
            c.Real -= 1
            w0 = PluralBesselJ(c, z, LoopN)
            ' Downward recurrence J_(c−1) = (2c/z)·J_c − J_(c+1), run v0 + 1 times.
            While v0 > -1
                w.Real = c.Real + c.Real
                w.Imag = c.Imag + c.Imag
                g = w / z
                w = g * w0
                r0.Real = w.Real - c0.Real
                r0.Imag = w.Imag - c0.Imag
                ' These are copies, not assignments. r0's fields are overwritten on the next pass,
                ' and assigning would tie c0, w0 and r0 to one instance.
                c0.CloneFrom(w0)
                w0.CloneFrom(r0)
                c.Real -= 1
                v0 -= 1
            End While
            Return w0
        End If
    End Function
    ''' <summary>
    ''' f at the integer order v, where the formulas of Y and K (and U at integer b) divide zero by
    ''' zero: the limit, from the orders v ± 0.001 and v ± 0.002 (Richardson).
    ''' </summary>
    Private Shared Function IntegerOrderLimit(f As Func(Of Plural, Plural), v As Double) As Plural
        Dim a As Plural = f(New Plural(v - 0.001, 0)) + f(New Plural(v + 0.001, 0))
        Dim b As Plural = f(New Plural(v - 0.002, 0)) + f(New Plural(v + 0.002, 0))
        Return (a * 4 - b) / 6
    End Function
    ''' <summary>
    ''' Y_v = (J_v cos vπ − J_(−v))/sin vπ. At integer order it is the limit
    ''' (IntegerOrderLimit).
    ''' </summary>
    Public Function PluralBesselY(v As Plural, z As Plural, LoopN As Plural) As Plural
        If (v.isBad Or z.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        If v.Imag = 0 AndAlso v.Real = Math.Round(v.Real) Then Return IntegerOrderLimit(Function(u) PluralBesselY(u, z, LoopN), v.Real)
        Dim r, c, g As New Plural
        Dim asd, w As New Plural
        w = PluralBesselJ(v, z, LoopN)
        c.Real = -v.Real
        c.Imag = -v.Imag
        asd = PluralBesselJ(c, z, LoopN)
        c.Real = v.Real * 3.14159265358979
        c.Imag = v.Imag * 3.14159265358979
        r = PluralSin(c)
        g = PluralCos(c)
        c = w * g
        c.Real -= asd.Real
        c.Imag -= asd.Imag
        g = c / r
        Return g
    End Function
    ''' <summary>
    ''' I_v(z) = J_v(iz)/i^v.
    ''' </summary>
    Public Function PluralBesselI(v As Plural, z As Plural, LoopN As Plural) As Plural
        If (v.isBad Or z.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim asd0, asd1 As New Plural
        Dim r As New Plural
        asd0.Real = -z.Imag
        asd0.Imag = z.Real
        asd1 = PluralBesselJ(v, asd0, LoopN)
        r.Imag = 1
        asd0 = r ^ v
        r = asd1 / asd0
        Return r
    End Function
    ''' <summary>
    ''' K_v is a constant multiple of (I_(−v) − I_v)/sin vπ.
    ''' </summary>
    Public Function PluralBesselK(v As Plural, z As Plural, LoopN As Plural) As Plural
        If (v.isBad Or z.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        If v.Imag = 0 AndAlso v.Real = Math.Round(v.Real) Then Return IntegerOrderLimit(Function(u) PluralBesselK(u, z, LoopN), v.Real)
        Dim r0, w, asd0 As New Plural
        r0 = PluralBesselI(v, z, LoopN)
        asd0.Real = -v.Real
        asd0.Imag = -v.Imag
        w = PluralBesselI(asd0, z, LoopN)
        w.Real -= r0.Real
        w.Imag -= r0.Imag
        w.Real *= 1.5707963267949
        w.Imag *= 1.5707963267949
        asd0.Real = v.Real * 3.14159265358979
        asd0.Imag = v.Imag * 3.14159265358979
        r0 = PluralSin(asd0)
        Return w / r0

    End Function
    ''' <summary>
    ''' J + i·Y when IsOneClass is True, J − i·Y otherwise; asd holds i·Y.
    ''' </summary>
    Public Function PluralHankel(v As Plural, z As Plural, IsOneClass As Boolean, LoopN As Plural) As Plural
        If (v.isBad Or z.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim r0, asd As New Plural
        r0 = PluralBesselY(v, z, LoopN)
        asd.Real = -r0.Imag
        asd.Imag = r0.Real
        r0 = PluralBesselJ(v, z, LoopN)
        If IsOneClass Then
            r0.Real += asd.Real
            r0.Imag += asd.Imag
        Else
            r0.Real -= asd.Real
            r0.Imag -= asd.Imag
        End If
        Return r0

    End Function
    ''' <summary>
    ''' Upper incomplete gamma. Γ(s) has poles at non-positive integers, so for Re s &lt; 0.5 within
    ''' 0.001 of an integer, Γ(s) − γ(s, x) is not used. Instead, s near 0 uses E1(x), near −1 e^(−x)/x − E1(x),
    ''' and lower integers step up through Γ(s, x) = (Γ(s + 1, x) − x^s·e^(−x))/s until order −1.
    ''' </summary>
    Public Function PluralGammaUpper(s As Plural, x As Plural) As Plural
        If (s.isBad Or x.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim r, sum, I1, I01, Sn, item As New Plural
        If (s.Real < 0.5) And (Math.Abs(s.Real - CLng(s.Real)) + Math.Abs(s.Imag) < 0.001) Then
            Dim n As Integer = CInt(s.Real - 0.1)
            If n >= -1 Then
                sum.Real = -x.Real
                sum.Imag = -x.Imag
                ' −E1(x): Ei(−x), whose log(−x) is log x, unless −x is negative real (Ei real there)
                I1 = PluralEi(sum)
                If sum.Imag <> 0 OrElse sum.Real > 0 Then I1 = I1 - PluralLog(sum) + PluralLog(x)
                If n = 0 Then Return -I1   ' Γ(0, x) = E1(x)
                r = PluralExp(sum)
                item = r / x
                I1.Real += item.Real
                I1.Imag += item.Imag
                Return I1
            End If
            I1 = x ^ s
            I01 = PluralExp(x)
            item = I01 * s
            Sn = I1 / item
            Sn.Real = -Sn.Real
            Sn.Imag = -Sn.Imag
            sum.CloneFrom(Sn)
            ' I01 must be a copy of s. It is later updated in place through CloneFrom, which would
            ' otherwise change the caller's s.
            I01.CloneFrom(s)
            r.Real = s.Real + 1
            r.Imag = s.Imag
            n += 1
            ' Unrolled: Γ(s, x) = −x^s e^(−x)/s − x^(s+1) e^(−x)/(s(s+1)) − … + Γ(r,
            ' x)/(s(s+1)…(r−1)). Sn carries each term and I01 carries the product.
            While n < -1
                I1 = Sn * x
                Sn = I1 / r
                sum.Real += Sn.Real
                sum.Imag += Sn.Imag
                item = I01 * r
                I01.CloneFrom(item)
                r.Real += 1
                n += 1
            End While
            I1 = PluralGammaUpper(r, x)
            r = I1 / I01
            sum.Real += r.Real
            sum.Imag += r.Imag
        Else
            I1 = PluralGammaLower(s, x)
            sum = PluralGamma(s)
            sum.Real -= I1.Real
            sum.Imag -= I1.Imag
        End If
        Return sum
    End Function

    ''' <summary>
    ''' Lower incomplete gamma by a continued fraction truncated at depth num = 100 and evaluated
    ''' from the bottom up. The tail is seeded with the root of a quadratic nearer s + 2num + 1. The
    ''' result is x^s e^(−x)/(s − s·x/root).
    ''' </summary>
    Public Function PluralGammaLower(s As Plural, x As Plural) As Plural
        If (s.isBad Or x.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim t, Fraction, Num_1, item, item0, item1, root As New Plural
        Dim parma_a, parma_b As New Plural
        Dim num As Integer = 100 'N值越大精度越高，100是建议数
        t.Real = s.Real + num + num + 1
        t.Imag = s.Imag
        '连分数法

        Fraction.Real = t.Real + 1
        Fraction.Imag = t.Imag
        Num_1.Real = t.Real - num
        Num_1.Imag = t.Imag
        parma_a = Num_1 * x
        parma_b.Real = x.Real * (num + 1)
        parma_b.Imag = x.Imag * (num + 1)
        Num_1 = t * Fraction
        item0.Real = Num_1.Real + parma_a.Real + parma_b.Real
        item0.Imag = Num_1.Imag + parma_a.Imag + parma_b.Imag
        item = item0 * item0
        item1 = Num_1 * parma_a
        item1.Real += item1.Real
        item1.Imag += item1.Imag
        item1.Real += item1.Real
        item1.Imag += item1.Imag
        item.Real -= item1.Real
        item.Imag -= item1.Imag
        item1 = PluralSqrt(item)
        t.Real = item0.Real + item1.Real
        t.Imag = item0.Imag + item1.Imag
        parma_b.Real = item0.Real - item1.Real
        parma_b.Imag = item0.Imag - item1.Imag
        Fraction.Real += Fraction.Real
        Fraction.Imag += Fraction.Imag
        item0 = t / Fraction
        item = parma_b / Fraction
        t.Real = s.Real + num + num + 1
        parma_b.Real = (t.Real - item0.Real) ^ 2 + (t.Imag - item0.Imag) ^ 2
        Fraction.Real = (t.Real - item.Real) ^ 2 + (t.Imag - item.Imag) ^ 2
        ' Keeps the root closer to t by squared distance.
        If parma_b.Real < Fraction.Real Then
            root.Real = item0.Real
            root.Imag = item0.Imag
        Else
            root.Real = item.Real
            root.Imag = item.Imag
        End If
        parma_b.Real = x.Real * num
        parma_b.Imag = x.Imag * num
        num -= 1
        t.Real = s.Real + num + num + 1
        t.Imag = s.Imag
        Fraction.Real = t.Real + 1
        Fraction.Imag = t.Imag
        parma_a.Real = t.Real - num
        parma_a.Imag = t.Imag
        While num >= 0
            item = parma_a * x
            item0 = item / root
            item1.Real = Fraction.Real - item0.Real
            item1.Imag = Fraction.Imag - item0.Imag
            Num_1 = parma_b / item1
            root.Real = t.Real + Num_1.Real
            root.Imag = t.Imag + Num_1.Imag
            t.Real -= 2
            parma_b.Real -= x.Real
            parma_b.Imag -= x.Imag
            Fraction.Real -= 2

            parma_a.Real -= 1
            num -= 1
        End While
        t = s * x
        parma_b = t / root
        Fraction.Real = s.Real - parma_b.Real
        Fraction.Imag = s.Imag - parma_b.Imag
        t = x ^ s
        parma_b = PluralExp(x)
        parma_a = parma_b * Fraction
        item1 = t / parma_a
        Return item1
    End Function
    ''' <summary>
    ''' IsDirichletLambda gives (1 − 2^(−s))·ζ(s); otherwise (1 − 2^(1−s))·ζ(s). r = 2^b − 1 is
    ''' negated at the end.
    ''' </summary>
    Public Function PluralDirichlet(s As Plural, IsDirichletLambda As Boolean) As Plural
        If (s.isBad) Then
            Dim parma As New Plural
            parma.SetBad()
            Return parma
        End If
        Dim b, r, a As New Plural
        b.Real = -s.Real
        b.Imag = -s.Imag
        If (Not IsDirichletLambda) Then b.Real += 1
        a.Real = 2
        r = a ^ b
        r.Real -= 1
        b = PluralZeta(s)
        a = b * r
        a.Real = -a.Real
        a.Imag = -a.Imag
        Return a
    End Function
    ''' <summary>
    ''' arg Γ(¼ + it/2) minus a constant times t/2, with s = ¼ + i·t/2 for complex t. The argument
    ''' is Im lnΓ, continuous in t (not wrapped into (−π, π]).
    ''' </summary>
    Public Function PluralRiemannSiegelTheta(t As Plural) As Plural
        If (t.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim s, item, e As New Plural
        s.Real = 0.25 - t.Imag * 0.5
        s.Imag = (t.Real) * 0.5
        item = PluralGammln(s)
        e.Real = item.Imag - t.Real * 0.5723649429247
        e.Imag = -t.Imag * 0.5723649429247
        Return e
    End Function
    ''' <summary>
    ''' Hurwitz ζ(s, a), only for Re a &gt; 0 (otherwise Nothing). Re s ≤ 2 and Re s &gt; 2 use two
    ''' different integrals over (0, ∞), each mapped to (0, π/2) by t = tan θ with about 2000
    ''' two-point panels. The Re s &gt; 2 form is ∫ t^(s−1) e^(−at)/(1 − e^(−t)) dt / Γ(s).
    ''' </summary>
    Public Function PluralHurwitzZeta(s As Plural, a As Plural) As Plural
        If (s.isBad Or a.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim item, item0, item1, item2, item3, item4, item5, item6, item7, sum, item8 As New Plural
        Dim t, error_, error2, error1 As Double
        error_ = 0.0007853981633974501
        error1 = 0.211324865405187 * error_
        error2 = 0.788675134594813 * error_
        t = 0.0#
        If a.Real > 0.0# Then
            If Not (s.Real > 2.0#) Then
                item.Real = (-s.Real) / 2.0#
                item.Imag = (-s.Imag) / 2.0#
                item1 = a * a

                While t < (1.57079632679)
                    item5.Real = t + error2

                    item3 = PluralCos(item5)
                    item4 = PluralSin(item5)
                    item2 = item4 / item3

                    item0 = item2 / a
                    item6 = PluralAtan(item0, True)
                    item0 = s * item6
                    item6 = PluralSin(item0)
                    ' Dividing by cos²θ is the Jacobian of t = tan θ.
                    item0 = item3 * item3
                    item3 = item6 / item0
                    item0 = item2 * item2
                    item0.Real += item1.Real
                    item0.Imag += item1.Imag

                    item4 = item0 ^ item


                    item0 = item3 * item4

                    item2.Real *= 6.28318530717958
                    item2.Imag *= 6.28318530717958
                    item3 = PluralExp(item2)
                    item3.Real += (-1.0)
                    item6 = item0 / item3
                    If ((Not Double.IsInfinity(item6.Real)) And Not Double.IsNaN(item6.Real) And (Not Double.IsInfinity(item6.Imag)) And Not Double.IsNaN(item6.Imag)) Then
                        item8.Real = item6.Real
                        item8.Imag = item6.Imag
                        item5.Real = t + error1
                        item3 = PluralCos(item5)
                        item4 = PluralSin(item5)

                        item2 = item4 / item3

                        item0 = item2 / a
                        item6 = PluralAtan(item0, True)
                        item0 = s * item6
                        item6 = PluralSin(item0)
                        item0 = item3 * item3
                        item3 = item6 / item0
                        item0 = item2 * item2
                        item0.Real += item1.Real
                        item0.Imag += item1.Imag

                        item4 = item0 ^ item

                        item0 = item3 * item4
                        item2.Real *= 6.28318530717958
                        item2.Imag *= 6.28318530717958
                        item3 = PluralExp(item2)
                        item3.Real += (-1.0)
                        item6 = item0 / item3
                        If ((Not Double.IsInfinity(item6.Real)) And Not Double.IsNaN(item6.Real) And (Not Double.IsInfinity(item6.Imag)) And Not Double.IsNaN(item6.Imag)) Then
                            item8.Real += item6.Real
                            item8.Imag += item6.Imag
                            sum.Real += item8.Real
                            sum.Imag += item8.Imag
                        End If
                    End If
                    t += error_
                End While
                sum.Real *= error_
                sum.Imag *= error_
                item3.Real = -s.Real
                item3.Imag = -s.Imag
                item2 = a ^ item3
                sum.Real += (item2.Real / 2.0#)
                sum.Imag += (item2.Imag / 2.0#)
                item3.Real += 1.0#
                item0 = item2 * a / item3
                sum.Real -= item0.Real
                sum.Imag -= item0.Imag
                Return sum
            End If
        Else
            Return Nothing
        End If
        item7.Real = s.Real - 1.0#
        item7.Imag = s.Imag

        While t < (1.57079632679)
            item5.Real = t + error2
            item3 = PluralCos(item5)
            item4 = PluralSin(item5)
            item2 = item4 / item3
            item = item2 ^ item7

            item0 = item3 * item3
            item3 = item / item0
            item2.Real = (-item2.Real)
            item2.Imag = (-item2.Imag)
            item = PluralExp(item2)
            item.Real += (-1.0)
            item4 = item3 / item
            item3 = a * item2
            item = PluralExp(item3)

            item0 = item * item4
            If ((Not Double.IsInfinity(item0.Real)) And Not Double.IsNaN(item0.Real) And (Not Double.IsInfinity(item0.Imag)) And Not Double.IsNaN(item0.Imag)) Then
                item8.Real = item0.Real
                item8.Imag = item0.Imag
                item5.Real = t + error1
                item3 = PluralCos(item5)
                item4 = PluralSin(item5)

                item2 = item4 / item3

                item = item2 ^ item7

                item0 = item3 * item3
                item3 = item / item0
                item2.Real = (-item2.Real)
                item2.Imag = (-item2.Imag)
                item = PluralExp(item2)
                item.Real += (-1.0)
                item4 = item3 / item
                item3 = a * item2
                item = PluralExp(item3)
                item0 = item * item4
                If ((Not Double.IsInfinity(item0.Real)) And Not Double.IsNaN(item0.Real) And (Not Double.IsInfinity(item0.Imag)) And Not Double.IsNaN(item0.Imag)) Then
                    item8.Real += item0.Real
                    item8.Imag += item0.Imag
                    sum.Real += item8.Real
                    sum.Imag += item8.Imag
                End If
            End If
            t += error_
        End While
        ' Negating the half-width turns 1/(e^(−t) − 1) into 1/(1 − e^(−t)).
        error_ /= 2.0#
        error_ = -error_
        sum.Real *= error_
        sum.Imag *= error_
        item = PluralGamma(s)
        item0 = sum / item

        Return item0
    End Function
    ''' <summary>
    ''' Ai′ from J of orders ∓2/3 at i·(2/3)·x^(3/2); item0's parts carry the factor i.
    ''' </summary>
    Public Function PluralAiryAiDerivative(x As Plural) As Plural
        If (x.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim item0, item1, item2, item3 As New Plural
        If Math.Abs(Math.Atan2(x.Imag, x.Real)) > Math.PI / 3 Then
            ' the form below holds for |arg x| ≤ π/3; elsewhere Ai′ = (x/3)·[J_(−2/3)(ζ) − J_(2/3)(ζ)],
            ' ζ = (2/3)(−x)^(3/2)
            item0 = (-x) ^ 1.5 * (2.0# / 3.0#)
            Return x / 3 * (PluralBesselJ(-2.0# / 3.0#, item0) - PluralBesselJ(2.0# / 3.0#, item0))
        End If
        item1.Real = 1.5
        item1 = x ^ item1

        item0.Real = -0.666666666666667 * item1.Imag
        item0.Imag = 0.666666666666667 * item1.Real
        item1 = PluralBesselJ(-0.666666666666667, item0)
        item2 = PluralBesselJ(0.666666666666667, item0)

        item0.Real = 0.906899682117107
        item0.Imag = 1.57079632679489
        item3 = item0 * item1
        item0.Imag = -1.57079632679489
        item1 = item0 * item2
        item3.Real -= item1.Real
        item3.Imag -= item1.Imag
        item3.Real /= 5.44139809270265
        item3.Imag /= 5.44139809270265
        item3.Real = -item3.Real
        item3.Imag = -item3.Imag
        item1 = x * item3
        Return item1
    End Function
    ''' <summary>
    ''' Bi′ from J of orders ∓2/3 at (2/3)(−x)^(3/2), divided by a constant at the end.
    ''' </summary>
    Public Function PluralAiryBiDerivative(x As Plural) As Plural
        If (x.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim item0, item1, item2, item3, item4, item5 As New Plural
        item0.Real = 1.5
        item5.Real = -x.Real
        item5.Imag = -x.Imag
        item1 = item5 ^ item0
        item3.Real = item1.Real * 0.666666666666667
        item3.Imag = item1.Imag * 0.666666666666667
        item2 = PluralBesselJ(-0.666666666666667, item3)
        item4 = PluralBesselJ(0.666666666666667, item3)
        item0.Real = 0.666666666666667
        item0.Imag = 0
        item5 = item1 ^ item0
        item3 = item2 * item5
        item4 = -item4 * x * x / item5   ' x²/(−x) on the branch of ζ
        item3.Real -= item4.Real
        item3.Imag -= item4.Imag
        item3.Real /= 1.73205080756888
        item3.Imag /= 1.73205080756888
        Return item3
    End Function
    ''' <summary>
    ''' ber = [J_v(z·e^(3πi/4)) + (−i)^v·I_v(z·q)]/2, where q is the unit-modulus value in item0.
    ''' </summary>
    Public Function PluralKelvinBer(v As Plural, z As Plural, LoopN As Plural) As Plural
        If (v.isBad Or z.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim item0 As New Plural
        Dim item1, item3, item4, item6 As New Plural
        item0.Real = 0.707106781186548
        item0.Imag = -0.707106781186547
        item1 = z * item0
        item3 = PluralBesselI(v, item1, LoopN)
        item4 = PluralBesselJ(v, z * New Plural(-0.707106781186548, 0.707106781186548), LoopN)
        item0.Real = 0
        item0.Imag = -1
        item6 = item0 ^ v
        item6 = item6 * item3
        item6.Real += item4.Real
        item6.Imag += item4.Imag
        item6.Real /= 2
        item6.Imag /= 2
        Return item6
    End Function
    ''' <summary>
    ''' bei = −i·(J_v(z·q′) − ber), with q′ in item0.
    ''' </summary>
    Public Function PluralKelvinBei(v As Plural, z As Plural, LoopN As Plural) As Plural
        If (v.isBad Or z.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim item0, item1, item6, item7 As New Plural
        item7 = PluralKelvinBer(v, z, LoopN)
        item0.Real = -0.707106781186548
        item0.Imag = 0.707106781186548
        item1 = z * item0
        item6 = PluralBesselJ(v, item1, LoopN)
        item6.Real -= item7.Real
        item6.Imag -= item7.Imag
        item7.Real = item6.Imag
        item7.Imag = -item6.Real
        Return item7

    End Function
    ''' <summary>
    ''' (z/2)^v/Γ(v + ½) times a constant times ∫₀^(π/2) cos^(2v)θ·sin(z sin θ) dθ (t = sin θ in
    ''' ∫₀¹ (1 − t²)^(v−½)·sin(zt) dt, whose end t = 1 is singular for v &lt; ½). Uses a three-point
    ''' Gauss rule on LoopN panels (6000 by default).
    ''' </summary>
    Public Function PluralStruveH(v As Plural, z As Plural, LoopN As Plural) As Plural
        If (v.isBad Or z.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim t, errordx, error1(2) As Double
        Dim n As Integer
        Dim u, u3, asd0, sum, sum0, sum1 As New Plural
        Dim error_ As Double
        Dim loopnn(2) As Plural
        If LoopN Is Nothing Then
            error_ = 6000.0#
        Else
            error_ = CInt(LoopN.Real)
            If error_ < 1 Then error_ = 6000.0#
        End If

        errordx = Math.PI / 2 / error_
        error1(0) = errordx * 0.112701665379258
        error1(1) = errordx * 0.5
        error1(2) = errordx * 0.887298334620742

        t = error1(0) + Math.PI / 2 - errordx / 2
        asd0.Real = v.Real + v.Real
        asd0.Imag = v.Imag + v.Imag
        ' t is π/2 past the first node, less half a panel, so the loop covers [0, π/2] and no panel
        ' past it by rounding. A panel with any non-finite sample is dropped whole.
        While error1(0) < t

            For n = 0 To 2
                u3 = z * Math.Sin(error1(n))
                u = PluralSin(u3)
                sum0.Real = Math.Cos(error1(n))
                u3 = sum0 ^ asd0
                loopnn(n) = u3 * u
                If Double.IsInfinity(loopnn(n).Real) Or Double.IsNaN(loopnn(n).Real) Or Double.IsInfinity(loopnn(n).Imag) Or Double.IsNaN(loopnn(n).Imag) _
                    Then GoTo NextStep
            Next n
            sum.Real += (loopnn(0).Real + loopnn(2).Real)
            sum.Imag += (loopnn(0).Imag + loopnn(2).Imag)
            sum1.Real += loopnn(1).Real
            sum1.Imag += loopnn(1).Imag
NextStep:
            error1(0) += errordx
            error1(1) += errordx
            error1(2) += errordx
        End While
        ' The outer and middle weights keep the 5 : 8 ratio of the three-point rule (0.3134/0.5015
        ' = 0.625), with the constant folded in.
        sum.Real *= 0.313438657526518
        sum.Imag *= 0.313438657526518
        sum1.Real *= 0.501501852042428
        sum1.Imag *= 0.501501852042428
        sum.Real += sum1.Real
        sum.Imag += sum1.Imag
        sum.Real *= errordx
        sum.Imag *= errordx
        asd0.Real = v.Real + 1.0# / 2.0#
        u3 = PluralGamma(asd0)
        sum1.Real = z.Real / 2
        sum1.Imag = z.Imag / 2
        u = sum1 ^ v
        sum1 = sum * u
        sum = sum1 / u3
        Return sum
    End Function
    ''' <summary>
    ''' L_v(z) = (−i)^(v+1)·H_v(iz).
    ''' </summary>
    Public Function PluralStruveL(v As Plural, z As Plural, LoopN As Plural) As Plural
        If (v.isBad Or z.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim item0, item1, w As New Plural
        item0.Real = v.Real + 1.0#
        item0.Imag = v.Imag
        item1.Imag = -1.0#

        w = item1 ^ item0
        item1.Real = -z.Imag
        item1.Imag = z.Real
        item0 = PluralStruveH(v, item1, LoopN)
        item1 = item0 * w
        Return item1
    End Function
    ''' <summary>
    ''' n must be a non-negative real integer, otherwise the result is Nothing. Chebyshev T and U
    ''' use cos(nθ) and sin((n+1)θ)/sin θ with θ = acos x. The other families take coefficients from
    ''' ClassMatrix, with arr(k) the coefficient of x^k. An unknown PolyType_ leaves arr as one
    ''' zero, so the result is 0.
    ''' </summary>
    Public Function PluralPolyGetValue(n As Plural, x As Plural, PolyType_ As Integer) As Plural  '多项式族的值
        '可选参数 PolyType_
        '1.Laguerre
        '2.Legendre
        '3.Euler
        '4.Bernoulli
        '5.Chebyshev_T
        '6.Chebyshev_U
        '7.Hermite
        '8.Lucas
        '9.Pell
        '10.Rook
        '11.Spread
        '12.Touchard
        If (n.isBad Or x.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim s As Integer
        Dim c As New ClassMatrix
        Dim t, item0 As New Plural
        If n.Imag <> 0 Then Return Nothing
        s = CInt(n.Real)
        If (s < 0) Then Return Nothing
        If n.Real - s <> 0 Then Return Nothing
        Dim arr(0) As Double
        If PolyType_ = 1 Then   'Laguerre
            arr = c.LaguerrePoly(s)
        ElseIf PolyType_ = 2 Then   'Legendre
            arr = c.LegendrePoly(s)
        ElseIf PolyType_ = 3 Then  'Euler
            arr = c.EulerPoly(s)
        ElseIf PolyType_ = 4 Then   'Bernoulli
            arr = c.BernoulliPoly(s)
        ElseIf PolyType_ = 5 Then   'Chebyshev_T
            t = PluralAcos(x, True)
            t.Real = t.Real * s
            t.Imag = t.Imag * s
            item0 = PluralCos(t)
            Return item0
        ElseIf PolyType_ = 6 Then   'Chebyshev_U
            t = PluralAcos(x, True)
            item0 = PluralSin(t)
            s += 1
            t.Real = t.Real * s
            t.Imag = t.Imag * s
            Return PluralSin(t) / item0
        ElseIf PolyType_ = 7 Then   'Hermite
            arr = c.HermitePoly(s)
        ElseIf PolyType_ = 8 Then  'Lucas
            arr = c.LucasPoly(s)
        ElseIf PolyType_ = 9 Then   'Pell
            arr = c.PellPoly(s)
        ElseIf PolyType_ = 10 Then  'Rook
            arr = c.RookPoly(s)
        ElseIf PolyType_ = 11 Then  'Spread
            arr = c.SpreadPoly(s)
        ElseIf PolyType_ = 12 Then   'Touchard
            arr = c.TouchardPoly(s)
        End If
        ' Horner's rule: item0 = item0·x + arr(k). Example: arr = {1, 2, 3}, x = 2 gives 3 → 8 →
        ' 17.
        s = arr.Length - 1
        item0.Real = arr(s)
        While s > 0    'Horner法则
            s -= 1
            t = item0 * x
            item0.Real = t.Real + arr(s)
            item0.Imag = t.Imag
        End While
        Return item0
    End Function
    ''' <summary>
    ''' Anger J = (1/π)∫₀^π cos(vθ − z sin θ) dθ, over LoopN panels (8000 by default) of a
    ''' three-point Gauss rule with weights 5/18 and 8/18 of the width. Non-finite samples drop the
    ''' panel.
    ''' </summary>
    Public Function PluralAngerJ(v As Plural, z As Plural, LoopN As Plural) As Plural
        If (v.isBad Or z.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim t, errordx, error1(2), asd0 As Double
        Dim n As Integer
        Dim item0, u, u3, sum0 As New Plural
        Dim error_ As Double
        Dim loopnn(2) As Plural
        If LoopN Is Nothing Then
            error_ = 8000.0#
        Else
            error_ = CInt(LoopN.Real)
            If error_ < 1 Then error_ = 8000.0#
        End If

        errordx = Math.PI / error_
        error1(0) = errordx * 0.112701665379258
        error1(1) = errordx * 0.5
        error1(2) = errordx * 0.887298334620742

        t = error1(0) + Math.PI - errordx / 2   ' no panel past π by rounding
        While error1(0) < t

            For n = 0 To 2
                u3.Real = v.Real * error1(n)
                u3.Imag = v.Imag * error1(n)

                asd0 = Sin(error1(n))
                sum0.Real = asd0 * z.Real
                sum0.Imag = asd0 * z.Imag
                u3.Real -= sum0.Real
                u3.Imag -= sum0.Imag
                loopnn(n) = PluralCos(u3)
                If Double.IsInfinity(loopnn(n).Real) Or Double.IsNaN(loopnn(n).Real) Or Double.IsInfinity(loopnn(n).Imag) Or Double.IsNaN(loopnn(n).Imag) _
                    Then GoTo NextStep
            Next n
            u.Real += (loopnn(0).Real + loopnn(2).Real)
            u.Imag += (loopnn(0).Imag + loopnn(2).Imag)
            item0.Real += loopnn(1).Real
            item0.Imag += loopnn(1).Imag
NextStep:
            error1(0) += errordx
            error1(1) += errordx
            error1(2) += errordx
        End While
        u.Real *= 0.277777777777778
        u.Imag *= 0.277777777777778

        item0.Real *= 0.444444444444444
        item0.Imag *= 0.444444444444444
        u.Real += item0.Real
        u.Imag += item0.Imag
        ' Dividing the width by π supplies the 1/π factor.
        errordx /= Math.PI
        u.Real *= errordx
        u.Imag *= errordx

        Return u
    End Function
    ''' <summary>
    ''' Weber E = (1/π)∫₀^π sin(vθ − z sin θ) dθ, with the same quadrature as PluralAngerJ.
    ''' </summary>
    Public Function PluralAngerE(v As Plural, z As Plural, LoopN As Plural) As Plural
        If (v.isBad Or z.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim t, errordx, error1(2), asd0 As Double
        Dim n As Integer
        Dim item0, u, u3, sum0 As New Plural
        Dim error_ As Double
        Dim loopnn(2) As Plural
        If LoopN Is Nothing Then
            error_ = 8000.0#
        Else
            error_ = CInt(LoopN.Real)
            If error_ < 1 Then error_ = 8000.0#
        End If

        errordx = Math.PI / error_
        error1(0) = errordx * 0.112701665379258
        error1(1) = errordx * 0.5
        error1(2) = errordx * 0.887298334620742

        t = error1(0) + Math.PI - errordx / 2   ' no panel past π by rounding
        While error1(0) < t

            For n = 0 To 2
                u3.Real = v.Real * error1(n)
                u3.Imag = v.Imag * error1(n)

                asd0 = Sin(error1(n))
                sum0.Real = asd0 * z.Real
                sum0.Imag = asd0 * z.Imag
                u3.Real -= sum0.Real
                u3.Imag -= sum0.Imag
                loopnn(n) = PluralSin(u3)
                If Double.IsInfinity(loopnn(n).Real) Or Double.IsNaN(loopnn(n).Real) Or Double.IsInfinity(loopnn(n).Imag) Or Double.IsNaN(loopnn(n).Imag) _
                    Then GoTo NextStep
            Next n
            u.Real += (loopnn(0).Real + loopnn(2).Real)
            u.Imag += (loopnn(0).Imag + loopnn(2).Imag)
            item0.Real += loopnn(1).Real
            item0.Imag += loopnn(1).Imag
NextStep:
            error1(0) += errordx
            error1(1) += errordx
            error1(2) += errordx
        End While

        u.Real *= 0.277777777777778
        u.Imag *= 0.277777777777778

        item0.Real *= 0.444444444444444
        item0.Imag *= 0.444444444444444
        u.Real += item0.Real
        u.Imag += item0.Imag
        errordx /= Math.PI
        u.Real *= errordx
        u.Imag *= errordx
        Return u
    End Function
    ''' <summary>
    ''' ∫₀^π (log sin θ)^n dθ over LoopN panels (16000 by default), three-point Gauss. The nodes are
    ''' interior, so sin θ &gt; 0 and PluralLog never sees zero.
    ''' </summary>
    Public Function PluralLogSine(n As Plural, LoopN As Plural) As Plural
        If (n.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim t, error1, error2(2) As Double
        Dim i As Integer
        Dim item0, u, u2, sum As New Plural
        Dim error_ As Double
        Dim loopnn(2) As Plural

        If LoopN Is Nothing Then
            error_ = 16000.0#
        Else
            error_ = CInt(LoopN.Real)
            If error_ < 1 Then error_ = 16000.0#
        End If
        error1 = Math.PI / error_
        error2(0) = error1 * 0.112701665379258
        error2(1) = error1 * 0.5
        error2(2) = error1 * 0.887298334620742
        t = error2(0) + Math.PI - error1 / 2   ' no panel past π by rounding
        '求和积分(log(sin()))
        While error2(0) < t
            For i = 0 To 2
                u2.Real = Sin(error2(i))
                item0 = PluralLog(u2)
                loopnn(i) = item0 ^ n
                If Double.IsInfinity(loopnn(i).Real) Or Double.IsNaN(loopnn(i).Real) Or Double.IsInfinity(loopnn(i).Imag) Or Double.IsNaN(loopnn(i).Imag) Then GoTo NextStep
            Next i
            u.Real += (loopnn(0).Real + loopnn(2).Real)
            u.Imag += (loopnn(0).Imag + loopnn(2).Imag)
            sum.Real += loopnn(1).Real
            sum.Imag += loopnn(1).Imag
NextStep:
            error2(0) += error1
            error2(1) += error1
            error2(2) += error1
        End While
        u.Real *= 0.277777777777778
        u.Imag *= 0.277777777777778
        sum.Real *= 0.444444444444444
        sum.Imag *= 0.444444444444444
        u.Real += sum.Real
        u.Imag += sum.Imag
        u.Real *= error1
        u.Imag *= error1
        Return u
    End Function
    ''' <summary>
    ''' U = Γ(1−b)/Γ(a−b+1)·M(a, b, z) + Γ(b−1)/Γ(a)·z^(1−b)·M(a−b+1, 2−b, z); at integer b the limit.
    ''' </summary>
    Public Function PluralConfluentHypergeometricU(a As Plural, b As Plural, z As Plural, LoopN As Plural) As Plural
        If (a.isBad Or b.isBad Or z.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        If b.Imag = 0 AndAlso b.Real = Math.Round(b.Real) Then Return IntegerOrderLimit(Function(u) PluralConfluentHypergeometricU(a, u, z, LoopN), b.Real)
        Dim t, t1, item0, item, item1, item2 As New Plural
        t1.Real = 1 - b.Real
        t1.Imag = -b.Imag
        t.Real = a.Real - b.Real + 1
        t.Imag = a.Imag - b.Imag
        '求合流超几何函数M
        item0 = PluralConfluentHypergeometricM(a, b, z, LoopN)
        item = PluralGamma(t1)
        item1 = item0 * item
        item = PluralGamma(t)
        item2 = item1 / item
        t1.Real += 1
        item0 = PluralConfluentHypergeometricM(t, t1, z, LoopN)
        t1.Real -= 1
        item = z ^ t1
        item1 = item0 * item
        item = PluralGamma(a)
        t = item1 / item
        t1.Real = b.Real - 1
        t1.Imag = b.Imag
        item = PluralGamma(t1)
        item0 = item * t
        item2.Real += item0.Real
        item2.Imag += item0.Imag
        Return item2
    End Function
    ''' <summary>
    ''' Kummer M. LoopN caps the series terms (2000 by default). A non-positive integer b is
    ''' accepted only when a is a non-positive integer with |a| &lt; |b|, giving a polynomial; other
    ''' such cases return Nothing.
    ''' </summary>
    Public Function PluralConfluentHypergeometricM(a As Plural, b As Plural, z As Plural, LoopN As Plural) As Plural
        If (a.isBad Or b.isBad Or z.isBad) Then
            Dim bad As New Plural
            bad.SetBad()
            Return bad
        End If
        Dim error_, asd_a, asd_b, nmax, cnt As Double
        Dim asd, w, ww, acp, b0, b0p, result0 As New Plural
        Dim temp1, temp2, temp3 As New Plural
        If LoopN Is Nothing Then
            error_ = 2000.0#
        Else
            error_ = CLng(LoopN.Real)
            If error_ < 1 Then error_ = 2000.0#
        End If
        If Not ((b.Imag = 0) And (b.Real = CLng(b.Real)) And (b.Real <= 0)) Then GoTo line3
        If Not ((a.Imag = 0) And (a.Real <= 0) And (a.Real = CLng(a.Real))) Then Return Nothing
        asd_a = a.Real * a.Real + a.Imag * a.Imag
        asd_b = b.Real * b.Real + b.Imag * b.Imag
        If Not (asd_a < asd_b) Then Return Nothing
line0:
        '有限项多项式
        nmax = CLng(-a.Real)
        ' Uses −a + 1 terms, each the previous times (a + k − 1)z/(k(b + k − 1)). Example a = −2:
        ' 1 − 2z/b + z²/(b(b+1)).
        result0.Real = 1
        cnt = 1
        asd.Real = 1
        While cnt <= nmax
            asd_a = (a.Real + cnt - 1) / cnt
            w.Real = b.Real + cnt - 1
            w.Imag = b.Imag
            asd = asd * asd_a * z / w
            result0.Real += asd.Real
            result0.Imag += asd.Imag
            cnt += 1
        End While
        Return result0
line3:
        ' Closed forms: a = 0 or z = 0 gives 1; a = −1 gives 1 − z/b; a = b gives e^z; a = b + 1
        ' gives (1 + z/b)e^z; a = 1, b = 2 gives (e^z − 1)/z.
        If (a.Real = 0) And (a.Imag = 0) Or (z.Real = 0) And (z.Imag = 0) Then
            result0.Real = 1
        ElseIf (a.Real = -1) And (a.Imag = 0) Then
            result0 = z / b
            result0.Real = (1 - result0.Real)
            result0.Imag = (-result0.Imag)
        ElseIf (a.Real = b.Real) And (a.Imag = b.Imag) Then
            result0 = PluralExp(z)
        ElseIf (a.Imag = b.Imag) And (a.Real - b.Real = 1) Then
            w = z / b
            w.Real += 1
            If z.Real > 5 Then
                acp.Real = -z.Real
                acp.Imag = -z.Imag
                ww = PluralExp(acp)
                result0 = w / ww
            Else
                ww = PluralExp(z)
                result0 = w * ww
            End If
        ElseIf (a.Imag = 0) And (b.Imag = 0) And (a.Real = 1) And (b.Real = 2) Then
            w = PluralExp(z)
            w.Real -= 1
            result0 = w / z
        Else
            If (a.Imag = 0) And (a.Real < 0) And (a.Real = CLng(a.Real)) Then GoTo line0
            asd_a = z.Real * z.Real + z.Imag * z.Imag
            asd_b = a.Real * a.Real + a.Imag * a.Imag
            ' The asymptotic form is used only when |z| exceeds both 10·|a| and 10·|b|; the tests
            ' compare squares against 100×.
            If (asd_a > 100 * asd_b) Then

                asd_b = b.Real * b.Real + b.Imag * b.Imag
                If (asd_a > 100 * asd_b) Then
                    '渐近展开
                    w.Real = 1
                    ww.Real = 1
                    b0.Real = 1
                    b0p.Real = 1
                    cnt = 1
                    While cnt < error_
                        asd.Real = a.Real + cnt - 1
                        asd.Imag = a.Imag
                        result0 = w * asd
                        asd.Real = a.Real - b.Real + cnt
                        asd.Imag = a.Imag - b.Imag
                        acp = asd * result0
                        w = acp / z
                        w.Real = w.Real / (-cnt)
                        w.Imag = w.Imag / (-cnt)

                        asd.Real = b.Real - a.Real + cnt - 1
                        asd.Imag = b.Imag - a.Imag
                        result0 = asd * ww
                        asd.Real = cnt - a.Real
                        asd.Imag = -a.Imag
                        acp = asd * result0
                        ww = acp / z
                        ww.Real = ww.Real / cnt
                        ww.Imag = ww.Imag / cnt
                        b0.Real += w.Real
                        b0.Imag += w.Imag
                        b0p.Real += ww.Real
                        b0p.Imag += ww.Imag
                        asd_a = w.Real * w.Real + w.Imag * w.Imag
                        asd_b = b0.Real * b0.Real + b0.Imag * b0.Imag

                        ' Squared moduli are compared, so 1e−8 means a term below 1e−4 of the
                        ' running sum, for both series.
                        If (asd_a / asd_b < 0.00000001) Then
                            asd_a = ww.Real * ww.Real + ww.Imag * ww.Imag
                            asd_b = b0p.Real * b0p.Real + b0p.Imag * b0p.Imag
                            If (asd_a / asd_b < 0.00000001) Then
                                Exit While
                            End If
                        End If
                        cnt += 1
                    End While
                    ' Phase factor for the first part: cos(πa) for real z, otherwise e^(±iπa) with
                    ' the sign taken from Atan(Im/Re).
                    If z.Imag = 0 Then
                        ww.Real = a.Real * Math.PI
                        ww.Imag = a.Imag * Math.PI
                        asd = PluralCos(ww)
                    Else
                        If z.Real = 0 Then
                            If z.Imag >= 0 Then
                                cnt = 1.5707963267948966
                            Else
                                cnt = -1.5707963267948966
                            End If
                        Else
                            cnt = Atan(z.Imag / z.Real)
                        End If
                        If ((cnt > -1.5707963267948966) And (cnt < 4.71238898038469)) Then
                            asd_a = 1
                        Else
                            asd_a = -1
                        End If

                        w.Real = 0
                        If asd_a = 1 Then
                            w.Imag = Math.PI
                        Else
                            w.Imag = -Math.PI
                        End If
                        ww = w * a
                        asd = PluralExp(ww)
                    End If
                    temp1 = PluralGamma(a)
                    temp2 = PluralGamma(b)
                    w.Real = b.Real - a.Real
                    w.Imag = b.Imag - a.Imag
                    temp3 = PluralGamma(w)
                    w = z ^ a
                    ww = w * temp3
                    acp = temp2 / ww
                    w = b0 * acp
                    b0 = w * asd
                    w.Real = a.Real - b.Real
                    w.Imag = a.Imag - b.Imag
                    ww = z ^ w
                    w = ww * b0p
                    ww = PluralExp(z)
                    acp = w * ww
                    w = temp2 * acp
                    b0p = w / temp1
                    result0.Real = b0.Real + b0p.Real
                    result0.Imag = b0.Imag + b0p.Imag
                    Return result0

                End If
            End If
            result0.Real = 1
            asd.Real = 1
            cnt = 1
            While cnt < error_
                w.Real = a.Real + cnt - 1
                w.Imag = a.Imag
                ww = asd * w
                ww.Real = ww.Real / cnt
                ww.Imag = ww.Imag / cnt
                acp = ww * z
                w.Real = b.Real + cnt - 1
                w.Imag = b.Imag
                asd = acp / w
                result0.Real += asd.Real
                result0.Imag += asd.Imag
                asd_a = asd.Real * asd.Real + asd.Imag * asd.Imag
                asd_b = result0.Real * result0.Real + result0.Imag * result0.Imag

                ' The power series stops at a term of 1e−15 of the sum (squares against 1e−30).
                If (asd_a / asd_b < 1.0E-30) Then
                    Exit While
                End If
                cnt += 1
            End While

        End If
        Return result0
    End Function
    ''' <summary>
    ''' M_{k,u}(z) = e^(−z/2)·z^(u+½)·M(u − k + ½, 1 + 2u, z). IsM False uses U instead, giving W.
    ''' </summary>
    Public Function PluralWhittaker(k As Plural, u As Plural, z As Plural, LoopN As Plural, IsM As Boolean) As Plural
        If (k.isBad Or u.isBad Or z.isBad) Then
            Dim bad As New Plural
            bad.SetBad()
            Return bad
        End If
        Dim a, b, d As New Plural
        a.Real = u.Real - k.Real + 0.5
        a.Imag = u.Imag - k.Imag

        b.Real = 1 + u.Real + u.Real
        b.Imag = u.Imag + u.Imag
        If IsM Then
            d = PluralConfluentHypergeometricM(a, b, z, LoopN)
        Else
            d = PluralConfluentHypergeometricU(a, b, z, LoopN)
        End If
        b.Real = u.Real + 0.5
        b.Imag = u.Imag
        a = z ^ b
        b = a * d
        a.Real = z.Real / 2
        a.Imag = z.Imag / 2
        d = PluralExp(a)
        Return b / d
    End Function

    ''' <summary>
    ''' L_n^a(x) = Γ(n + a + 1)/(Γ(a + 1)Γ(n + 1))·M(−n, a + 1, x), with the ratio taken through
    ''' log-gamma.
    ''' </summary>
    Public Function PluralLaguerreL(n As Plural, a As Plural, x As Plural, LoopN As Plural) As Plural
        If (n.isBad Or a.isBad Or x.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim w, w2, w3, v, ex As New Plural
        w.Real = a.Real + 1
        w.Imag = a.Imag
        w2 = PluralGammln(w)
        w.Real += n.Real
        w.Imag += n.Imag
        w3 = PluralGammln(w)
        w.Real = n.Real + 1

        w.Imag = n.Imag
        v = PluralGammln(w)
        w3.Real = w3.Real - w2.Real - v.Real
        w3.Imag = w3.Imag - w2.Imag - v.Imag
        ex = PluralExp(w3)
        w2.Real = -n.Real
        w2.Imag = -n.Imag

        w.Real = a.Real + 1
        w.Imag = a.Imag

        v = PluralConfluentHypergeometricM(w2, w, x, LoopN)
        w2 = ex * v
        Return w2

    End Function
    ''' <summary>
    ''' Same scaled Carlson form as the incomplete F: R_F(c − 1, c − k², c) − (n/3)·R_J(c − 1, c −
    ''' k², c, c + n), with c = 1/sin²z.
    ''' </summary>
    Public Function PluralEllipticIntegralPi(n As Plural, z As Plural, k As Plural) As Plural
        If (k.isBad Or n.isBad Or z.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim s1, yy, r1, r2, item0, item1 As New Plural
        s1 = PluralSin(z)
        item0 = s1 * s1
        item1.Real = 1
        yy = item1 / item0
        item1 = k * k

        r1.Real = yy.Real - 1
        r1.Imag = yy.Imag
        r2.Real = yy.Real - item1.Real
        r2.Imag = yy.Imag - item1.Imag

        item1.Real = yy.Real + n.Real
        item1.Imag = yy.Imag + n.Imag
        item0 = PluralEllipticRF(r1, r2, yy)
        r1 = PluralEllipticRJ(r1, r2, yy, item1)
        r1.Real /= 3
        r1.Imag /= 3
        item1 = r1 * n
        item0.Real -= item1.Real
        item0.Imag -= item1.Imag
        Return item0
    End Function
    ''' <summary>
    ''' Gauss ₂F₁. c = 0 gives Nothing. Uses the series inside the region below or when IsCal is
    ''' set. z = 1 uses the gamma ratio. Re z ≤ 0 uses (1 − z)^(−a)·₂F₁(a, c − b; c; z/(z − 1)).
    ''' Everything else uses the connection formula in 1 − z.
    ''' </summary>
    Public Function Hypergeometric2F1(a As Plural, b As Plural, c As Plural, z As Plural,
                           LoopN As Integer, IsCal As Boolean) As Plural
        If (a.isBad Or b.isBad Or c.isBad Or z.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim parma_a, Sn, Sn1, tm, item0, item1, sum As New Plural
        If (c.Real = 0) And (c.Imag = 0) Then Return Nothing
        ' |Re| + |Im| < 1 is a stricter region than |z| < 1.
        If (Math.Abs(z.Real) + Math.Abs(z.Imag) < 0.9999999999999999) Or IsCal Then
            Dim n As Double = 2
            sum.Real = 1
            item1 = a * b
            item0 = item1 * z
            item1 = item0 / c
            parma_a.Real = a.Real
            parma_a.Imag = a.Imag
            Sn.Real = b.Real
            Sn.Imag = b.Imag
            Sn1.Real = c.Real
            Sn1.Imag = c.Imag
            ' Each term is the previous times (a + k)(b + k)z/((c + k)(k + 1)). Stops at LoopN
            ' terms or when |Re| + |Im| of a term is below 1e−16.
            While n <= LoopN
                sum.Real += item1.Real
                sum.Imag += item1.Imag
                If Abs(item1.Real) + Abs(item1.Imag) < 0.0000000000000001 Then
                    Exit While
                End If
                parma_a.Real += 1
                Sn.Real += 1
                Sn1.Real += 1
                item0 = parma_a * item1
                item1 = Sn * item0
                item0 = z * item1
                item1 = item0 / Sn1
                item1.Real /= n
                item1.Imag /= n
                n += 1
            End While
            Return sum
        ElseIf Math.Abs(z.Real - 1) + Math.Abs(z.Imag) < 0.0000000000000001 Then
            parma_a.Real = c.Real - a.Real
            parma_a.Imag = c.Imag - a.Imag
            Sn.Real = c.Real - b.Real
            Sn.Imag = c.Imag - b.Imag
            Sn1.Real = parma_a.Real - b.Real
            Sn1.Imag = parma_a.Imag - b.Imag
            ' A zero among c − a, c − b or c − a − b puts a pole in the gamma ratio, so the series
            ' is forced instead.
            If Math.Abs(parma_a.Real) + Math.Abs(parma_a.Imag) < 0.0000000000000001 Or Math.Abs(Sn.Real) + Math.Abs(Sn.Imag) < 0.0000000000000001 Or Math.Abs(Sn1.Real) + Math.Abs(Sn1.Imag) < 0.0000000000000001 Then
                Return Hypergeometric2F1(a, b, c, z, LoopN, True)
            End If
            item0 = PluralGammln(parma_a)
            item1 = PluralGammln(Sn)
            parma_a = PluralGammln(c)
            Sn = PluralGammln(Sn1)
            tm.Real = parma_a.Real + Sn.Real - item0.Real - item1.Real
            tm.Imag = parma_a.Imag + Sn.Imag - item0.Imag - item1.Imag
            Return PluralExp(tm)
        End If
        If Not (z.Real <= 0) Then GoTo line1
        Sn1.Real = 1 - z.Real
        Sn1.Imag = -z.Imag
line7:
        Sn.Real = c.Real - b.Real
        Sn.Imag = c.Imag - b.Imag
        parma_a = z / Sn1
        parma_a.Real = -parma_a.Real
        parma_a.Imag = -parma_a.Imag
        item1 = Hypergeometric2F1(a, Sn, c, parma_a, LoopN, IsCal)
        item0 = Sn1 ^ a
        Return item1 / item0
line1:
        Sn1.Real = 1 - z.Real
        Sn1.Imag = -z.Imag
        parma_a.Real = c.Real - a.Real
        parma_a.Imag = c.Imag - a.Imag
        Sn.Real = c.Real - b.Real
        Sn.Imag = c.Imag - b.Imag
        tm.Real = parma_a.Real - b.Real
        tm.Imag = parma_a.Imag - b.Imag
        ' A zero among these values or a, b makes one gamma term infinite. The Pfaff form is tried
        ' if it shrinks |z|; otherwise the series is forced.
        If Math.Abs(parma_a.Real) + Math.Abs(parma_a.Imag) < 0.0000000000000001 Or Math.Abs(Sn.Real) + Math.Abs(Sn.Imag) < 0.0000000000000001 Or Math.Abs(tm.Real) + Math.Abs(tm.Imag) < 0.0000000000000001 Or Math.Abs(a.Real) + Math.Abs(a.Imag) < 0.0000000000000001 Or Math.Abs(b.Real) + Math.Abs(b.Imag) < 0.0000000000000001 Then
            parma_a = z / Sn1
            If Math.Abs(parma_a.Real) + Math.Abs(parma_a.Imag) < Math.Abs(z.Real) + Math.Abs(z.Imag) Then GoTo line7
            Return Hypergeometric2F1(a, b, c, z, LoopN, True)
        End If
        ' First term: Γ(c)Γ(c−a−b)/(Γ(c−a)Γ(c−b))·₂F₁(a, b; a+b−c+1; 1−z). Second term:
        ' Γ(c)Γ(a+b−c)/(Γ(a)Γ(b))·(1−z)^(c−a−b)·₂F₁(c−a, c−b; c−a−b+1; 1−z).
        item0 = PluralGammln(parma_a)
        item1 = PluralGammln(Sn)
        parma_a = PluralGammln(tm)
        tm = PluralGammln(c)
        sum.Real = tm.Real + parma_a.Real - item0.Real - item1.Real
        sum.Imag = tm.Imag + parma_a.Imag - item0.Imag - item1.Imag
        parma_a.Real = a.Real + b.Real - c.Real + 1
        parma_a.Imag = a.Imag + b.Imag - c.Imag
        item0 = Hypergeometric2F1(a, b, parma_a, Sn1, LoopN, False)
        item1 = PluralExp(sum)
        sum = item0 * item1
        parma_a.Real -= 1
        item0 = PluralGammln(parma_a)
        item1 = Sn1 ^ parma_a
        parma_a = PluralGammln(a)
        Sn = PluralGammln(b)
        tm.Real += (item0.Real - parma_a.Real - Sn.Real)
        tm.Imag += (item0.Imag - parma_a.Imag - Sn.Imag)
        parma_a = PluralExp(tm)
        item0 = parma_a / item1
        parma_a.Real = c.Real - a.Real
        parma_a.Imag = c.Imag - a.Imag
        Sn.Real = c.Real - b.Real
        Sn.Imag = c.Imag - b.Imag
        tm.Real = parma_a.Real - b.Real + 1
        tm.Imag = parma_a.Imag - b.Imag
        item1 = Hypergeometric2F1(parma_a, Sn, tm, Sn1, LoopN, False)
        parma_a = item0 * item1
        sum.Real += parma_a.Real
        sum.Imag += parma_a.Imag
        Return sum
    End Function

    ''' <summary>
    ''' Solves w + log w = log z, that is w·e^w = z on the principal log. If |Re z| + |Im z| ≤
    ''' error_, z is returned. It starts at w = log(z)/2 and applies damped Newton steps. If still
    ''' above tolerance, it tries w ← z/e^w for up to 1000 passes, keeping the best w. LoopN is
    ''' passed by value, so the caller's count is unchanged.
    ''' </summary>
    Public Function PluralMulLog(z As Plural, LoopN As Integer, error_ As Double) As Plural
        If z.isBad Then
            Dim ret As New Plural
            ret.SetBad()
            Return ret
        End If
        Dim temp0, retw, w0, prod As New Plural
        Dim item0(1), item1(1), item2(1) As Double
        Dim temp2, temp1, temp As Double

        If Math.Abs(z.Real) + Math.Abs(z.Imag) <= error_ Then
            retw.Real = z.Real
            retw.Imag = z.Imag
            Return retw
        End If
        w0 = PluralLog(z)
        retw.Real = w0.Real / 2
        retw.Imag = w0.Imag / 2
        item1(0) = Math.Log(retw.Real ^ 2 + retw.Imag ^ 2) / 2 + retw.Real - w0.Real

        item1(1) = retw.Imag + Math.Atan2(retw.Imag, retw.Real) - w0.Imag

        temp2 = Math.Abs(item1(0)) + Math.Abs(item1(1))

        While LoopN > 0
            LoopN -= 1
            temp1 = retw.Real ^ 2 + retw.Imag ^ 2
            item0(0) = retw.Real / temp1 + 1
            item0(1) = retw.Imag / temp1
            temp1 = item0(0) * item0(0) + item0(1) * item0(1)

            ' Newton step f/f′, with f = log w + w − log z and f′ = 1/w + 1.
            item2(0) = (item1(0) * item0(0) - item1(1) * item0(1)) / temp1
            item2(1) = (item1(1) * item0(0) + item1(0) * item0(1)) / temp1
            temp1 = 1
            ' Tries step factors 1, 0.9, … down to −1 and takes the first that lowers |f|. If none
            ' does, the Newton stage stops.
            While temp1 >= -1
                temp0.Real = retw.Real - temp1 * item2(0)
                temp0.Imag = retw.Imag - temp1 * item2(1)

                item1(0) = Math.Log(temp0.Real ^ 2 + temp0.Imag ^ 2) / 2 + temp0.Real - w0.Real
                item1(1) = temp0.Imag + Math.Atan2(temp0.Imag, temp0.Real) - w0.Imag


                temp = Math.Abs(item1(0)) + Math.Abs(item1(1))

                If temp < temp2 Then
                    retw.Real = temp0.Real
                    retw.Imag = temp0.Imag
                    If temp <= error_ Then Return retw
                    temp2 = temp
                    Exit While
                End If
                temp1 -= 0.1
            End While
            If temp1 < -1 Then Exit While
        End While


        LoopN = 1000


        ' The fixed-point stage stops at the smaller of error_ and 1e−6·(|Re z| + |Im z|).
        temp1 = Math.Abs(z.Real) + Math.Abs(z.Imag)
        temp1 *= 0.000001
        If temp1 < error_ Then error_ = temp1

        If temp2 > error_ Then
            temp0.Imag = z.Imag
            temp0.Real = z.Real
            w0 = PluralExp(temp0)


            While LoopN > 0
                LoopN -= 1
                prod = w0 * temp0
                temp = Math.Abs(prod.Real - z.Real) + Math.Abs(prod.Imag - z.Imag)
                If temp < temp2 Then
                    retw.Real = temp0.Real
                    retw.Imag = temp0.Imag
                    If temp <= error_ Then Return retw
                    temp2 = temp
                End If
                temp0 = z / w0

                w0 = PluralExp(temp0)
            End While
        End If

        Return retw

    End Function

    ''' <summary>
    ''' Carlson R_F by duplication. λ = √x√y + √x√z + √y√z, and every argument and their mean become
    ''' (· + λ)/4. Stopping is checked only after more than 40 passes, against a bound that shrinks
    ''' 16-fold per pass, with about 500 passes at most.
    ''' </summary>
    Public Function PluralEllipticRF(ByRef x As Plural, ByRef y As Plural, ByRef z As Plural) As Plural
        If (x.isBad Or y.isBad Or z.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim a, an, temp, parma_a, parma_b, parma_c, edx, dex, tep1, dax, m, te, m2 As New Plural
        Dim t1, t2 As Double
        a.Real = (x.Real + y.Real + z.Real) / 3
        a.Imag = (x.Imag + y.Imag + z.Imag) / 3

        temp.Real = x.Real
        temp.Imag = x.Imag
        parma_a.Real = y.Real
        parma_a.Imag = y.Imag
        parma_b.Real = z.Real
        parma_b.Imag = z.Imag
        t1 = (a.Real - temp.Real) ^ 2 + (a.Imag - temp.Imag) ^ 2
        t2 = (a.Real - parma_a.Real) ^ 2 + (a.Imag - parma_a.Imag) ^ 2
        If t1 < t2 Then t1 = t2
        t2 = (a.Real - parma_b.Real) ^ 2 + (a.Imag - parma_b.Imag) ^ 2
        If t1 < t2 Then t1 = t2

        t1 *= 32182.9794868543
        t2 = 0
        While t2 <= 500
            edx = PluralSqrt(temp)
            dex = PluralSqrt(parma_a)
            parma_c = PluralSqrt(parma_b)
            m = edx * dex
            te = edx * parma_c
            m2 = dex * parma_c
            m2.Real += m.Real + te.Real
            m2.Imag += m.Imag + te.Imag
            an.Real = (a.Real + m2.Real) / 4
            an.Imag = (a.Imag + m2.Imag) / 4
            edx.Real = (temp.Real + m2.Real) / 4
            edx.Imag = (temp.Imag + m2.Imag) / 4
            dex.Real = (parma_a.Real + m2.Real) / 4
            dex.Imag = (parma_a.Imag + m2.Imag) / 4
            parma_c.Real = (parma_b.Real + m2.Real) / 4
            parma_c.Imag = (parma_b.Imag + m2.Imag) / 4
            a.Real = an.Real
            a.Imag = an.Imag
            temp.Real = edx.Real
            temp.Imag = edx.Imag
            parma_a.Real = dex.Real
            parma_a.Imag = dex.Imag
            parma_b.Real = parma_c.Real
            parma_b.Imag = parma_c.Imag
            If t2 > 40 AndAlso (((an.Real) * (an.Real)) + ((an.Imag) * (an.Imag))) <= t1 Then Exit While
            t1 /= 16
            t2 += 1
        End While
        a.Real = (x.Real + y.Real + z.Real) / 3
        a.Imag = (x.Imag + y.Imag + z.Imag) / 3
        ' Order matters: the mean is saved here before an is multiplied by 4 per pass, and the
        ' final square root uses the saved, unscaled value.
        parma_b.Real = an.Real
        parma_b.Imag = an.Imag
        ' t2 is a Double counter; the 0.2 threshold ends the count without an exact equality test.
        While t2 > 0.2
            t2 -= 1
            an.Real += an.Real
            an.Real += an.Real
            an.Imag += an.Imag
            an.Imag += an.Imag
        End While
        dax.Real = a.Real - x.Real
        dax.Imag = a.Imag - x.Imag
        edx = dax / an

        dax.Real = a.Real - y.Real
        dax.Imag = a.Imag - y.Imag
        dex = dax / an

        tep1.Real = -edx.Real - dex.Real
        tep1.Imag = -edx.Imag - dex.Imag

        temp = edx * dex
        parma_a = tep1 * tep1
        dax.Real = temp.Real - parma_a.Real
        dax.Imag = temp.Imag - parma_a.Imag
        m = temp * tep1
        temp = dax * dax

        parma_a = dax * m

        ' Series 1 − E2/10 + E3/14 + E2²/24 − 3·E2·E3/44 in the normalized deviations X, Y and Z =
        ' −X − Y.
        tep1.Real = 1.0# - dax.Real / 10.0# + m.Real / 14.0# + temp.Real / 24.0# - parma_a.Real * 0.0681818181818182
        tep1.Imag = -dax.Imag / 10.0# + m.Imag / 14.0# + temp.Imag / 24.0# - parma_a.Imag * 0.0681818181818182
        edx = PluralSqrt(parma_b)

        a = tep1 / edx
        Return a

    End Function
    ''' <summary>
    ''' Carlson R_C by the same duplication, with λ = 2√x√y + y and mean (x + 2y)/3.
    ''' </summary>
    Public Function PluralEllipticRC(ByRef x As Plural, ByRef y As Plural) As Plural
        If (x.isBad Or y.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim an, an1, x0, y0, lam, de, edx, dex As New Plural
        Dim ampl, t1 As Double

        x0.Real = x.Real
        x0.Imag = x.Imag
        y0.Real = y.Real
        y0.Imag = y.Imag
        an.Real = (x.Real + y.Real + y.Real) / 3
        an.Imag = (x.Imag + y.Imag + y.Imag) / 3
        ampl = (an.Real - x.Real) ^ 2 + (an.Imag - x.Imag) ^ 2
        ampl *= 759.835685651592
        t1 = 0
        Do
            edx = PluralSqrt(x0)
            dex = PluralSqrt(y0)
            lam = edx * dex
            lam.Real = lam.Real + lam.Real + y0.Real
            lam.Imag = lam.Imag + lam.Imag + y0.Imag
            an1.Real = (an.Real + lam.Real) / 4
            an1.Imag = (an.Imag + lam.Imag) / 4
            edx.Real = (x0.Real + lam.Real) / 4
            edx.Imag = (x0.Imag + lam.Imag) / 4
            dex.Real = (y0.Real + lam.Real) / 4
            dex.Imag = (y0.Imag + lam.Imag) / 4
            If t1 > 40 AndAlso an1.Real * an1.Real + an1.Imag * an1.Imag <= ampl Then Exit Do
            an.Real = an1.Real
            an.Imag = an1.Imag
            x0.Real = edx.Real
            x0.Imag = edx.Imag
            y0.Real = dex.Real
            y0.Imag = dex.Imag
            ampl /= 16
            t1 += 1
        Loop While t1 <= 500
        y0 = PluralSqrt(an1)
        While t1 > 0.2
            t1 -= 1
            an1.Real += an1.Real
            an1.Real += an1.Real
            an1.Imag += an1.Imag
            an1.Imag += an1.Imag
        End While
        an.Real = (x.Real + y.Real + y.Real) / 3
        an.Imag = (x.Imag + y.Imag + y.Imag) / 3
        dex.Real = y.Real - an.Real
        dex.Imag = y.Imag - an.Imag
        de = dex / an1
        edx = de * de
        dex = edx * de
        ' Series 1 + 3s²/10 + s³/7 + 3s⁴/8 + 9s⁵/22 + 159s⁶/208 + 9s⁷/8, where s is the scaled
        ' deviation of y from the mean.
        x0.Real = 1.0# + edx.Real * 0.3 + dex.Real / 7.0#
        x0.Imag = edx.Imag * 0.3 + dex.Imag / 7.0#
        an = edx * edx
        an1 = dex * edx
        x0.Real += (an.Real * 0.375 + an1.Real * 0.409090909090909)
        x0.Imag += (an.Imag * 0.375 + an1.Imag * 0.409090909090909)
        de = an * edx
        dex = an1 * edx
        x0.Real += (de.Real * 0.764423076923077 + dex.Real * 1.125)
        x0.Imag += (de.Imag * 0.764423076923077 + dex.Imag * 1.125)
        an1 = x0 / y0

        Return an1
    End Function

    ''' <summary>
    ''' Carlson R_J by duplication. Each pass adds 4^(−m)·R_C(1, 1 + δ/d²)/d, with d =
    ''' (√p+√x)(√p+√y)(√p+√z) and δ shrinking 64-fold per pass.
    ''' </summary>
    Public Function PluralEllipticRJ(ByRef x As Plural, ByRef y As Plural, ByRef z As Plural, ByRef p As Plural) As Plural
        If (x.isBad Or y.isBad Or z.isBad Or p.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim an, an1, x0, y0, z0, p0, sqx, sqy, sqz, sqp, lxy, lxz, lam, dm, delta, rc, sum As New Plural
        Dim dx, dy, dz, dp, e2, e3, e4, e5 As New Plural
        Dim ampl, t1, tol, t As Double
        an.Real = (x.Real + y.Real + z.Real + p.Real + p.Real) / 5
        an.Imag = (x.Imag + y.Imag + z.Imag + p.Imag + p.Imag) / 5
        sqx.Real = p.Real - x.Real
        sqx.Imag = p.Imag - x.Imag
        sqy.Real = p.Real - y.Real
        sqy.Imag = p.Imag - y.Imag
        sqz.Real = p.Real - z.Real
        sqz.Imag = p.Imag - z.Imag
        x0 = sqx * sqy
        delta = x0 * sqz

        tol = (an.Real - x.Real) ^ 2 + (an.Imag - x.Imag) ^ 2
        t = (an.Real - y.Real) ^ 2 + (an.Imag - y.Imag) ^ 2
        If tol < t Then tol = t
        t = (an.Real - z.Real) ^ 2 + (an.Imag - z.Imag) ^ 2
        If tol < t Then tol = t
        t = (an.Real - p.Real) ^ 2 + (an.Imag - p.Imag) ^ 2
        If tol < t Then tol = t
        tol *= 15874.010519682
        x0.Real = x.Real
        x0.Imag = x.Imag
        y0.Real = y.Real
        y0.Imag = y.Imag
        z0.Real = z.Real
        z0.Imag = z.Imag
        p0.Real = p.Real
        p0.Imag = p.Imag
        ampl = 1
        t1 = 0 '次数控制
        Do
            sqx = PluralSqrt(x0)
            sqy = PluralSqrt(y0)
            sqz = PluralSqrt(z0)
            sqp = PluralSqrt(p0)
            lxy = sqx * sqy
            lxz = sqx * sqz
            lam = sqy * sqz
            lam.Real += (lxy.Real + lxz.Real)
            lam.Imag += (lxy.Imag + lxz.Imag)
            sqx.Real += sqp.Real
            sqx.Imag += sqp.Imag
            sqy.Real += sqp.Real
            sqy.Imag += sqp.Imag
            sqz.Real += sqp.Real
            sqz.Imag += sqp.Imag
            lxy = sqx * sqy
            dm = lxy * sqz
            an1.Real = (an.Real + lam.Real) / 4
            an1.Imag = (an.Imag + lam.Imag) / 4
            sqx.Real = (x0.Real + lam.Real) / 4
            sqx.Imag = (x0.Imag + lam.Imag) / 4
            sqy.Real = (y0.Real + lam.Real) / 4
            sqy.Imag = (y0.Imag + lam.Imag) / 4
            sqz.Real = (z0.Real + lam.Real) / 4
            sqz.Imag = (z0.Imag + lam.Imag) / 4
            sqp.Real = (p0.Real + lam.Real) / 4
            sqp.Imag = (p0.Imag + lam.Imag) / 4
            lxy = dm * dm
            rc = delta / lxy

            If t1 > 30 AndAlso an1.Real * an1.Real + an1.Imag * an1.Imag <= tol Then Exit Do

            rc.Real += 1
            lxy.Real = 1
            lxy.Imag = 0

            lxz = PluralEllipticRC(lxy, rc)
            lxz.Real /= ampl
            lxz.Imag /= ampl

            lxy = lxz / dm
            sum.Real += lxy.Real
            sum.Imag += lxy.Imag
            an.Real = an1.Real
            an.Imag = an1.Imag
            x0.Real = sqx.Real
            x0.Imag = sqx.Imag
            y0.Real = sqy.Real
            y0.Imag = sqy.Imag
            z0.Real = sqz.Real
            z0.Imag = sqz.Imag
            p0.Real = sqp.Real
            p0.Imag = sqp.Imag
            ampl *= 4
            delta.Real /= 64
            delta.Imag /= 64
            tol /= 16
            t1 += 1
        Loop While t1 <= 500
        '下面是重新计算值
        sum.Real += (sum.Real + sum.Real)
        ' These two steps make the running sum 6 times its value (3×, then 2×).
        sum.Imag += (sum.Imag + sum.Imag)
        sum.Real += sum.Real
        sum.Imag += sum.Imag
        an.Real = (x.Real + y.Real + z.Real + p.Real + p.Real) / 5
        an.Imag = (x.Imag + y.Imag + z.Imag + p.Imag + p.Imag) / 5
        p0 = PluralSqrt(an1)

        While t1 > 0.2
            t1 -= 1
            an1.Real += an1.Real
            an1.Imag += an1.Imag
            an1.Real += an1.Real
            an1.Imag += an1.Imag
        End While

        x0.Real = an.Real - x.Real
        x0.Imag = an.Imag - x.Imag
        dx = x0 / an1
        y0.Real = an.Real - y.Real
        y0.Imag = an.Imag - y.Imag
        dy = y0 / an1
        z0.Real = an.Real - z.Real
        z0.Imag = an.Imag - z.Imag
        dz = z0 / an1
        dp.Real = -(dx.Real + dy.Real + dz.Real) / 2
        dp.Imag = -(dx.Imag + dy.Imag + dz.Imag) / 2
        x0 = dx * dy
        y0 = dx * dz
        z0 = dy * dz
        lxy = dp * dp
        e2.Real = x0.Real + y0.Real + z0.Real - lxy.Real - lxy.Real - lxy.Real
        e2.Imag = x0.Imag + y0.Imag + z0.Imag - lxy.Imag - lxy.Imag - lxy.Imag
        x0 *= dz
        e5 = x0 * lxy
        y0 = e2 * dp
        z0 = dp * lxy
        e3.Real = x0.Real + y0.Real + y0.Real + z0.Real + z0.Real + z0.Real + z0.Real
        e3.Imag = x0.Imag + y0.Imag + y0.Imag + z0.Imag + z0.Imag + z0.Imag + z0.Imag
        lxz.Real = x0.Real + x0.Real + y0.Real + z0.Real + z0.Real + z0.Real
        lxz.Imag = x0.Imag + x0.Imag + y0.Imag + z0.Imag + z0.Imag + z0.Imag
        e4 = lxz * dp
        lxy = e2 * e2
        lxz = e2 * e3

        ' Series in E2 … E5 of the normalized deviations, divided by p0·an1, which is 4^n·A^(3/2).
        an.Real = 1 - e2.Real * 0.214285714285714 + e3.Real / 6.0# + lxy.Real * 0.102272727272727
        an.Real += (e5.Real * 0.115384615384615 - e4.Real * 0.136363636363636 - lxz.Real * 0.173076923076923)
        an.Imag = -e2.Imag * 0.214285714285714 + e3.Imag / 6.0# + lxy.Imag * 0.102272727272727
        an.Imag += (e5.Imag * 0.115384615384615 - e4.Imag * 0.136363636363636 - lxz.Imag * 0.173076923076923)
        lxy = p0 * an1
        an1 = an / lxy
        an1.Real += sum.Real
        an1.Imag += sum.Imag

        Return an1
    End Function
    ''' <summary>
    ''' R_G = [z·R_F − (x − z)(y − z)·R_D/3 + √(xy/z)]/2, with R_D = R_J(x, y, z, z).
    ''' </summary>
    Public Function PluralEllipticRG(ByRef x As Plural, ByRef y As Plural, ByRef z As Plural) As Plural
        If (x.isBad Or y.isBad Or z.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim lz, lx, a, temp, temp2, temp0 As New Plural
        temp0 = PluralEllipticRF(x, y, z)

        lz = temp0 * z
        a = PluralEllipticRJ(x, y, z, z)


        lx.Real = x.Real - z.Real
        lx.Imag = x.Imag - z.Imag
        temp = a * lx

        lx.Real = y.Real - z.Real
        lx.Imag = y.Imag - z.Imag
        temp2 = lx * temp
        lz.Real -= temp2.Real / 3
        lz.Imag -= temp2.Imag / 3

        lx = x * y
        lx = lx / z
        temp = PluralSqrt(lx)

        lz.Real += temp.Real
        lz.Imag += temp.Imag
        lz.Real /= 2
        lz.Imag /= 2

        Return lz

    End Function
    ''' <summary>
    ''' E(z, k) = R_F(c − 1, c − k², c) − (k²/3)·R_D(c − 1, c − k², c), with c = 1/sin²z.
    ''' </summary>
    Public Function PluralEllipticE(ByRef z As Plural, ByRef k As Plural) As Plural
        If (k.isBad Or z.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim xy, s, s1, yy, llz As New Plural
        s1 = PluralSin(z)
        s = s1 * s1
        llz.Real = 1
        yy = llz / s
        xy = k * k
        Dim r1, r2 As New Plural
        r1.Real = yy.Real - 1
        r1.Imag = yy.Imag
        r2.Real = yy.Real - xy.Real
        r2.Imag = yy.Imag - xy.Imag
        s1 = PluralEllipticRF(r1, r2, yy)
        llz = PluralEllipticRJ(r1, r2, yy, yy)
        llz.Real /= 3
        llz.Imag /= 3
        r1 = xy * llz
        s1.Real -= r1.Real
        s1.Imag -= r1.Imag
        Return s1
    End Function
    ''' <summary>
    ''' Z = (k²/3)·sin b cos b·√(1 − k² sin²b)·R_J(0, 1 − k², 1, 1 − k² sin²b)/K(k). s0 stays zero
    ''' as the first R_J argument.
    ''' </summary>
    Public Function PluralJacobiZeta(ByRef b As Plural, ByRef k As Plural) As Plural
        If (k.isBad Or b.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim xy, s, s0, s1, s2, yy, nth As New Plural
        s1 = PluralSin(b)
        s = s1 * s1
        xy = k * k
        s1 = xy * s
        s2.Real = 1 - xy.Real
        s2.Imag = -xy.Imag
        nth.Real = 1
        s1.Real = 1 - s1.Real
        s1.Imag = -s1.Imag
        yy = PluralEllipticRJ(s0, s2, nth, s1)
        s = PluralSqrt(s1)
        s2 = yy * s
        xy.Real = xy.Real / 3
        xy.Imag = xy.Imag / 3
        nth = s2 * xy
        s1 = PluralCos(b)
        s = PluralSin(b)
        s = s1 * s
        yy = s * nth

        s = PluralEllipticIntegralK(k)
        s1 = yy / s
        Return s1
    End Function
    ''' <summary>
    ''' Built from R_F(0, 1 − k², 1) and R_J(0, 1 − k², 1, 1 − k²/Δ²), with Δ² = 1 − (1 − k²)·sin²b.
    ''' s0 stays zero, and a constant scales the result at the end.
    ''' </summary>
    Public Function PluralHeumanLambda(ByRef b As Plural, ByRef k As Plural) As Plural
        If (k.isBad Or b.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim xy, s, s0, s1, yy, nth, s2, x1, z, th, h As New Plural

        xy = k * k
        th = PluralSin(b)
        s.Real = 1 - xy.Real
        s.Imag = -xy.Imag
        s1.Real = 1
        z = th * th
        h = z * s
        h.Real = 1 - h.Real
        h.Imag = -h.Imag
        z = PluralSqrt(h)
        h = k / z
        nth = h * h
        s2.Real = 1 - nth.Real
        s2.Imag = -nth.Imag
        x1 = PluralEllipticRF(s0, s, s1) '第一类椭圆积分
        yy = PluralEllipticRJ(s0, s, s1, s2)
        nth.Real /= 3
        nth.Imag /= 3
        s = nth * yy
        x1.Real += s.Real
        x1.Imag += s.Imag
        yy = x1 * th
        th = PluralCos(b)
        x1 = yy * th
        yy = x1 / z
        xy.Real = 1 - xy.Real
        xy.Imag = -xy.Imag
        x1 = xy * yy
        x1.Real *= 0.636619772367582
        x1.Imag *= 0.636619772367582
        Return x1

    End Function
    ''' <summary>
    ''' sn or cn for real u and 0 ≤ m ≤ 1. The forward AGM steps store a(n), and b(n) holds half the
    ''' gap between the means. The angle is then unwound with φ ← (φ + asin(b·sin φ/a))/2.
    ''' </summary>
    Public Function PluralJacobiSn_Or_Cn(u As Double, m As Double, IsSn As Boolean) As Double
        '椭圆函数sn(u,m)的值，m=k*k
        '算术几何平均数法
        Dim a(0 To 20) As Double
        Dim b(0 To 20) As Double
        Dim c, an As Double
        Dim n As Integer
        Dim n1 As Integer = 20

        a(0) = 1
        c = Sqrt(1 - m)
        b(0) = Math.Sqrt(m)
        n = 1
line1:
        While n <= n1
            a(n) = (a(n - 1) + c) / 2
            an = Math.Sqrt(a(n - 1) * c)
            b(n) = (a(n - 1) - c) / 2
            If b(n) < 0.0000000000000001 Then Exit While
            c = an
            n += 1
        End While
        ' The arrays grow by 20 entries and the forward pass resumes; depth is capped at 500.
        If n > n1 Then
            If n > 500 Then
                n = 500
            Else
                n1 += 20
                ReDim Preserve a(n1)
                ReDim Preserve b(n1)
                GoTo line1
            End If
        End If
        c = (2 ^ n) * a(n) * u
        While n > 0
            c = 0.5 * (Math.Asin((b(n) * Sin(c)) / a(n)) + c)
            n -= 1
        End While
        If IsSn Then
            Return math_sin(c)
        Else
            Return math_cos(c)
        End If
    End Function
    ''' <summary>
    ''' Type_ 1 gives sn, 2 gives cn, anything else dn. m must be real in [0, 1], otherwise Nothing.
    ''' Complex u uses the addition formula with sn of the imaginary part at 1 − m; dn01 holds √(1 −
    ''' sn01²).
    ''' </summary>
    Public Function PluralJacobiSnCnDn(u As Plural, m As Plural, Type_ As Integer) As Plural
        If (m.isBad Or u.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        ElseIf m.Imag <> 0 Or m.Real < 0 Or m.Real > 1 Then
            Return Nothing
        End If
        Dim w0 As New Plural
        Dim sn00, sn01, dn00, dn01, cn00, cn01 As Double
        If u.Imag = 0 Then
            If Type_ = 2 Then
                w0.Real = PluralJacobiSn_Or_Cn(u.Real, m.Real, False)
            Else
                w0.Real = PluralJacobiSn_Or_Cn(u.Real, m.Real, True)
                If Type_ = 3 Then w0.Real = Math.Sqrt(1 - m.Real * w0.Real * w0.Real)
            End If
        Else
            sn00 = PluralJacobiSn_Or_Cn(u.Real, m.Real, True)
            cn00 = PluralJacobiSn_Or_Cn(u.Real, m.Real, False)
            dn00 = Math.Sqrt(1 - m.Real * sn00 ^ 2)
            sn01 = PluralJacobiSn_Or_Cn(u.Imag, 1 - m.Real, True)
            dn01 = PluralJacobiSn_Or_Cn(u.Imag, 1 - m.Real, False)
            cn01 = Math.Sqrt(1 - (1 - m.Real) * sn01 ^ 2)
            If Type_ = 1 Then
                w0.Real = sn00 * cn01
                w0.Imag = cn00 * dn00 * sn01 * dn01
            ElseIf Type_ = 2 Then
                w0.Real = cn00 * dn01
                w0.Imag = -sn00 * dn00 * sn01 * cn01
            Else
                w0.Real = dn00 * dn01 * cn01
                w0.Imag = -m.Real * sn00 * cn00 * sn01
            End If
            sn00 *= sn01
            ' Shared denominator dn01² + m·(sn00·sn01)².
            sn00 = dn01 * dn01 + m.Real * sn00 * sn00
            w0.Real /= sn00
            w0.Imag /= sn00
        End If
        Return w0
    End Function
    ''' <summary>
    ''' x within 1e−6 of 1 (with no imaginary part) returns 1. The result is ratio·x^p·(1 − x)^(q −
    ''' 1)/(p·B(p, q)), with B taken through log-gamma.
    ''' </summary>
    Public Function PluralIncompleteBeta(ByRef p As Plural, ByRef q As Plural, ByRef x As Plural) As Plural
        'lentz连分式→不完全β函数
        If (p.isBad Or q.isBad Or x.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim a0, a1, b0, b1, fg, D0, D1, f1, item0, item1, item2, item3, item4, item5, r1, s1, t1, ratio As New Plural
        If Math.Abs(x.Imag) < 0.0000000001 AndAlso Math.Abs(x.Real - 1) < 0.000001 Then
            a0.Real = 1
            Return a0
        End If
        a0.Real = 1 - x.Real
        a0.Imag = -x.Imag
        b0 = q * x
        item0 = b0 / a0
        item1 = item0 * item0
        item2 = q * q
        item3 = p * q
        Dim an, bn As Double
        an = 1
        bn = 1

        item4.Real = item0.Real + q.Real + q.Real
        item4.Imag = item0.Imag + q.Imag + q.Imag

        item4.Real += item4.Real
        item4.Imag += item4.Imag
        item5.Real = (p.Real - 1) * an + bn
        item5.Imag = p.Imag * an
        r1 = item4 * item5

        item4.Real = p.Real - 2 - item0.Real
        item4.Imag = p.Imag - item0.Imag
        item5 = item3 * item4
        r1.Real += item5.Real
        r1.Imag += item5.Imag
        item4.Real = p.Real + an + an
        item4.Imag = p.Imag
        item5 = item4 * q
        item4.Real -= 2
        s1 = item4 * item5
        f1 = r1 / s1
        item4.Real = q.Real - 1
        item4.Imag = q.Imag
        item5 = item0 * item4
        item4.Real = p.Real + 1
        item4.Imag = p.Imag
        s1 = q * item4
        fg = item5 / s1
        a0.Real = 1
        a0.Imag = 0
        a1.Real = 1
        a1.Imag = 0
        b0.Real = 0
        b0.Imag = 0
        b1.Real = 1
        b1.Imag = 0
        item4 = fg * a0
        item5 = f1 * a1
        D0.Real = item4.Real + item5.Real
        D0.Imag = item4.Imag + item5.Imag
        item4 = fg * b0
        item5 = f1 * b1
        D1.Real = item4.Real + item5.Real
        D1.Imag = item4.Imag + item5.Imag
        ' The placeholder only seeds ratio when D1 is zero. ratio is compared and replaced only
        ' once an > 40.
        If D1.Real = 0 And D1.Imag = 0 Then
            ratio = New Plural
            ratio.Real = 16.234548454
        Else
            ratio = D0 / D1
        End If
        a0.Real = a1.Real
        a0.Imag = a1.Imag
        a1.Real = D0.Real
        a1.Imag = D0.Imag
        b0.Real = b1.Real
        b0.Imag = b1.Imag
        b1.Real = D1.Real
        b1.Imag = D1.Imag
        bn = 4
        an = 2
        While an < 6000
            item4.Real = p.Real + q.Real + an - 2
            item4.Imag = p.Imag + q.Imag
            item5 = item4 * item1
            item5.Real *= (an - 1)
            item5.Imag *= (an - 1)
            item4.Real = (p.Real + an - 1)
            item4.Imag = p.Imag
            r1 = item4 * item5
            item4.Real = q.Real - an
            item4.Imag = q.Imag
            item5 = item4 * r1

            item4.Real = p.Real + an + an - 3
            item4.Imag = p.Imag
            r1 = item4 * item2
            item4.Real += 1
            s1 = item4 * item4
            t1 = r1 * s1
            item4.Real += 1
            s1 = item4 * t1
            fg = item5 / s1
            item4.Real = item0.Real + q.Real + q.Real
            item4.Imag = item0.Imag + q.Imag + q.Imag
            item4.Real += item4.Real
            item4.Imag += item4.Imag
            item5.Real = (p.Real - 1) * an + bn
            item5.Imag = p.Imag * an
            r1 = item4 * item5
            item4.Real = p.Real - 2 - item0.Real
            item4.Imag = p.Imag - item0.Imag
            item5 = item3 * item4
            r1.Real += item5.Real
            r1.Imag += item5.Imag
            item4.Real = p.Real + an + an
            item4.Imag = p.Imag
            item5 = item4 * q
            item4.Real -= 2
            s1 = item4 * item5
            f1 = r1 / s1
            item4 = fg * a0
            item5 = f1 * a1
            D0.Real = item4.Real + item5.Real
            D0.Imag = item4.Imag + item5.Imag
            item4 = fg * b0
            item5 = f1 * b1
            D1.Real = item4.Real + item5.Real
            D1.Imag = item4.Imag + item5.Imag
            ' Convergence is tested from an > 40 on, as a |Re| + |Im| change below 1e−12, with at
            ' most 6000 steps.
            If an > 40 Then
                item4 = D0 / D1
                If Math.Abs(item4.Real - ratio.Real) + Math.Abs(item4.Imag - ratio.Imag) < 0.000000000001 Then Exit While
                ratio.Real = item4.Real
                ratio.Imag = item4.Imag
            End If
            a0.Real = a1.Real
            a0.Imag = a1.Imag
            a1.Real = D0.Real
            a1.Imag = D0.Imag
            b0.Real = b1.Real
            b0.Imag = b1.Imag
            b1.Real = D1.Real
            b1.Imag = D1.Imag
            bn += an + an + 1
            an += 1
        End While
        item4 = x ^ p '开始计算x的p幂
        item5.Real = 1 - x.Real
        item5.Imag = -x.Imag
        r1.Real = q.Real - 1
        r1.Imag = q.Imag
        s1 = item5 ^ r1 '开始计算 (1-x) ^(q-1)
        a0 = item4 * s1
        item4 = PluralGammln(p)
        item5 = PluralGammln(q)

        s1.Real = p.Real + q.Real
        s1.Imag = p.Imag + q.Imag

        r1 = PluralGammln(s1)
        item4.Real += (item5.Real - r1.Real)
        item4.Imag += (item5.Imag - r1.Imag)

        item5 = PluralExp(item4)

        b0 = item5 * p

        item4 = a0 / b0
        a0 = ratio * item4
        Return a0
    End Function
    ''' <summary>
    ''' Geometric–harmonic mean: a ← √(ab) and b ← 2ab/(a + b), until |a − b| ≤ Erro or LoopN runs
    ''' out; then returns (a + b)/2. LoopN is ByRef and counted down, so the caller's variable
    ''' changes.
    ''' </summary>
    Public Function PluralGeometryHarmonicMean(ByRef x1 As Plural, ByRef y1 As Plural, ByRef LoopN As Integer, ByRef Erro As Double) As Plural
        If (x1.isBad Or y1.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim an, yn, xn1, ans, d2 As New Plural
        an.Real = x1.Real
        an.Imag = x1.Imag
        yn.Real = y1.Real
        yn.Imag = y1.Imag

        d2.Real = 1
        While LoopN > 0
            If Math.Abs(an.Real - yn.Real) + Math.Abs(an.Imag - yn.Imag) <= Erro Then Return an
            xn1.Real = an.Real + yn.Real
            xn1.Imag = an.Imag + yn.Imag
            ' When a + b is near zero, b ← 2/(1/a + 1/b) avoids dividing by the small sum.
            If Math.Abs(xn1.Real) + Math.Abs(xn1.Imag) <= Erro Then

                xn1 = d2 / an
                ans = d2 / yn

                If xn1 Is Nothing Or ans Is Nothing Then
                    an.Real = (an.Real + yn.Real) / 2
                    an.Imag = (an.Imag + yn.Imag) / 2
                    Return an
                End If
                xn1.Real += ans.Real
                xn1.Imag += ans.Imag
                ans = an * yn
                an = PluralSqrt(ans)
                yn = d2 / xn1
                yn.Real += yn.Real
                yn.Imag += yn.Imag
            Else
                ' The product is taken before an is overwritten, so both new values come from the
                ' old pair.
                ans = an * yn
                an = PluralSqrt(ans)
                ans.Real += ans.Real
                ans.Imag += ans.Imag
                yn = ans / xn1
            End If
            LoopN -= 1
        End While
        an.Real = (an.Real + yn.Real) / 2
        an.Imag = (an.Imag + yn.Imag) / 2
        Return an

    End Function
    ''' <summary>
    ''' Arithmetic–geometric mean. LoopN is ByRef and counted down. Returns the average of the final
    ''' pair.
    ''' </summary>
    Public Function PluralArithmeticGeometricMean(ByRef x1 As Plural, ByRef y1 As Plural, ByRef LoopN As Integer, ByRef Erro As Double) As Plural
        If (x1.isBad Or y1.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim an, yn, xn1, ans As New Plural
        an.Real = x1.Real
        an.Imag = x1.Imag '上下界
        yn.Real = y1.Real
        yn.Imag = y1.Imag
        While (Math.Abs(an.Real - yn.Real) + Math.Abs(an.Imag - yn.Imag)) > Erro And LoopN > 0
            ' The sum and product are taken before an changes.
            xn1.Real = an.Real + yn.Real
            xn1.Imag = an.Imag + yn.Imag
            ans = an * yn

            an = PluralSqrt(ans)
            yn.Real = xn1.Real / 2
            yn.Imag = xn1.Imag / 2
            LoopN -= 1
        End While
        an.Real += yn.Real
        an.Imag += yn.Imag
        an.Real /= 2
        an.Imag /= 2
        Return an
    End Function

    ''' <summary>
    ''' Instance method on Me: ψ((z + 1)/2) − ψ(z/2).
    ''' </summary>
    Public Function PluralErdelyiG() As Plural
        If Me.isBad Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim a, b As New Plural
        a.Real = Me.Real / 2
        a.Imag = Me.Imag / 2
        b.Real = a.Real + 0.5
        b.Imag = a.Imag
        Return PluralDiffGamma(b) - PluralDiffGamma(a)
    End Function
    ''' <summary>
    ''' z!! = 2^(z/2 − y)·π^y·Γ(z/2 + 1) with y = (cos πz − 1)/4, so y = 0 for even integers and −½
    ''' for odd. Example z = 3: 4·π^(−½)·Γ(2.5) = 3.
    ''' </summary>
    Public Function PluralDoubleFactorial(ByRef x As Plural) As Plural
        If (x.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim y, n As New Plural
        y = PluralCos(3.14159265358979 * x) / 4 - 0.25
        n = x / 2

        Return 2 ^ (n - y) * 3.14159265358979 ^ y * PluralGamma(n + 1)
    End Function

    ''' <summary>
    ''' ψ(z) + 1/z equals ψ(z + 1), so this is ψ(z + 1) plus the constant.
    ''' </summary>
    Public Function PluralHarmonischeZahlen(ByRef z As Plural) As Plural
        If (z.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Return PluralDiffGamma(z) + 1 / z + 0.5772156649015329
    End Function
    ''' <summary>
    ''' Each part keeps the sign of its input: 2.7 → 0.7 and −2.3 → −0.3; a whole number gives 0.
    ''' </summary>
    Public Function PluralFractionalPart() As Plural
        If (Me.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim r As New Plural
        r.Real = Me.Real - Math.Floor(Me.Real)
        If Me.Real < 0 Then
            r.Real = Me.Real - Math.Floor(Me.Real)
            If (Not r.Real = 0.0#) Then r.Real -= 1.0#
        End If
        r.Imag = Me.Imag - Math.Floor(Me.Imag)
        If (Me.Imag < 0.0#) AndAlso (Not r.Imag = 0.0#) Then r.Imag -= 1
        Return r
    End Function
    ''' <summary>
    ''' Coded result: real part 1 if greater, 2 if less, 0 if equal; imaginary part adds 8 if
    ''' greater, 16 if less, 4 if equal. Example: (3 + i) vs (2 + 5i) gives 17; equal values give 4.
    ''' </summary>
    Public Function PluralCompare(ByRef obj As Plural) As Plural
        If (Me.isBad Or obj.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim r As New Plural
        If Me.Real > obj.Real Then
            r.Real = 1
        ElseIf Me.Real < obj.Real Then
            r.Real = 2
        End If
        If Me.Imag > obj.Imag Then
            r.Real += 8
        ElseIf Me.Imag < obj.Imag Then
            r.Real += 16
        Else
            r.Real += 4
        End If
        Return r
    End Function
    ''' <summary>
    ''' F = 2^L·e^(−cη − iρ)·ρ^(L+1)·M(L + 1 − iη, 2L + 2, 2iρ)·|Γ(L + 1 + iη)|/Γ(2L + 2), with c
    ''' the constant shown. A Nothing from M is passed on.
    ''' </summary>
    Public Function PluralCoulombWaveF(ByRef L As Plural, ByRef Eta As Plural, ByRef density As Plural, ByRef loopn As Plural) As Plural
        If (L.isBad Or Eta.isBad Or density.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim w0, w1, i As New Plural
        i.Imag = 1

        w0 = PluralConfluentHypergeometricM(L + 1 - i * Eta, L + L + 2, 2 * i * density, loopn)
        If w0 Is Nothing Then Return Nothing
        w1 = (2 ^ L) * PluralExp(-1.5707963267949 * Eta - i * density) * density ^ (L + 1) * w0
        i = PluralGamma(L + 1 + i * Eta)
        w0 = PluralGamma(L + L + 2)
        Return (w1 / w0) * Math.Sqrt(i.Real ^ 2 + i.Imag ^ 2)

    End Function
    ''' <summary>
    ''' Li_s(z) = z·(½ + ∫…) + Γ(1 − s, −log z)/(−log z)^(1 − s). The integral runs over u in (0, 1)
    ''' with t = 1/u − 1, using n panels of two Gauss points. Dividing by u² is the Jacobian.
    ''' Li_s(0) = 0, where log z has no value.
    ''' </summary>
    Public Function PluralPolylogarithmLi(ByRef s As Plural, ByRef z As Plural, ByRef n As Integer) As Plural
        If (s.isBad Or z.isBad) Then
            Dim d As New Plural
            d.SetBad()
            Return d
        End If
        Dim t, err, no, error2, sq, ws, m As Double
        Dim w0, w1, w2, w3, k As New Plural
        t = 0.0#
        err = 1.0# / n
        no = err / 2.0#
        error2 = no / 1.73205080756888
        Dim i As Integer = n
        m = 0.0#
        ' w0 is both the accumulator and the object on which PluralLog, PluralSin, PluralAtan and
        ' PluralGammaUpper are called. None of these reads Me, so the sum is not disturbed.
        w1 = w0.PluralLog(z)
        If w1 Is Nothing Then Return New Plural
        w2 = s / 2.0#
        While i > 0
            t = m + no + error2
            sq = t * t
            t = 1 / t - 1
            k.Real = t

            ws = Math.Exp(-t * 6.28318530717958)
            ' Samples with e^(−2πt) ≤ 1e−32 are skipped. That is t above about 11.7, or u below
            ' about 0.079.
            If (Math.Abs(ws) > 1.0E-32) Then
                w3 = (ws * w0.PluralSin((s * w0.PluralAtan(k, True)) - (t * w1))) / (sq * ((1 + t * t) ^ w2) * (1 - ws))
                If ((Not Double.IsNaN(w3.Real)) And Not Double.IsNaN(w3.Imag) And (Not Double.IsInfinity(w3.Real)) And (Not Double.IsInfinity(w3.Imag))) Then w0 = w0 + w3
            End If
            t = m + no - error2
            sq = t * t
            t = 1 / t - 1
            k.Real = t

            ws = Math.Exp(-t * 6.28318530717958)
            If (Math.Abs(ws) > 1.0E-32) Then
                w3 = (ws * w0.PluralSin((s * w0.PluralAtan(k, True)) - (t * w1))) / (sq * ((1 + t * t) ^ w2) * (1 - ws))
                If ((Not Double.IsNaN(w3.Real)) And Not Double.IsNaN(w3.Imag) And (Not Double.IsInfinity(w3.Real)) And (Not Double.IsInfinity(w3.Imag))) Then w0 = w0 + w3
            End If
            m += err
            i -= 1
        End While
        w0 *= err
        w0 = (w0 + 0.5) * z
        w1 = 0 - w1
        w2 = 1 - s
        w3 = w0.PluralGammaUpper(w2, w1) / (w1 ^ w2)
        Return w0 + w3
    End Function
    ''' <summary>
    ''' Bad means NaN in either part; infinities are not bad.
    ''' </summary>
    Public Function isBad() As Boolean
        Return Double.IsNaN(Real) Or Double.IsNaN(Imag)
    End Function

End Class
