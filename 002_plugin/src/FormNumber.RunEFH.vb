' Evaluates a named special function element by element over vectors of complex inputs, with the
' functions grouped into three dispatchers: Run_e, Run_f and Run_h. Each dispatcher receives the
' lowercase function name in comment and checks arry.Length against the argument counts that the
' name allows. It then reads argument j of element e from ValueData(j, e, 0) as the real part and
' ValueData(j, e, 1) as the imaginary part. It loads these into the scratch values z1 to z4, calls
' one Plural method and stores the result in K(e, 0) and K(e, 1). An unknown name or a bad
' argument count is reported through DispContant and returns False; otherwise every row from 0 to
' m is written and the result is True.
Option Explicit On

Imports MathSword
Imports System.Math

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form


#Region "条件编译-计算"
    '第四段
    Private Function Run_e(ByRef z1 As Plural, ByRef z2 As Plural, ByRef z3 As Plural, ByRef z4 As Plural, ByRef z0 As Plural, ByRef m As Integer,
                       ByRef K(,) As Double, ByRef ValueData(,,) As Double, ByRef arry() As String,
                       ByRef comment As String) As Boolean
        ' The element index e runs from 0 to m inclusive, so m is the last row rather than a
        ' count: m = 4 fills five rows of K. If m is negative, no loop body runs and the function
        ' still returns True with K untouched.
        Dim e As Integer
        ' The Case labels are all lowercase names, and several of them select more than one arity
        ' inside the branch. The z parameters are ByRef, so after a successful call the caller's
        ' z1 to z4 and z0 hold the values of the last element processed.
        Select Case comment
            Case "erf"
                ' The arity is checked before any row is written, so a rejected call leaves K
                ' exactly as the caller passed it.
                If arry.Length = 1 Then
                    For e = 0 To m
                        z1.Real = ValueData(0, e, 0)
                        z1.Imag = ValueData(0, e, 1)
                        ' The method is invoked on z0 with the input in z1, and the returned value
                        ' replaces z0 before both parts are copied into row e. There is no error
                        ' handling here, so if the call throws, the exception leaves the function
                        ' with the earlier rows of K already overwritten.
                        z0 = z0.PluralErf(z1)

                        K(e, 0) = z0.Real
                        K(e, 1) = z0.Imag
                    Next e
                Else : DispContant("Erf只接收1个参数", False) : Return False
                End If
            Case "exp"
                If arry.Length = 1 Then
                    For e = 0 To m
                        z1.Real = ValueData(0, e, 0)
                        z1.Imag = ValueData(0, e, 1)
                        z0 = z0.PluralExp(z1)
                        K(e, 0) = z0.Real
                        K(e, 1) = z0.Imag
                    Next e
                Else : DispContant("exp只接收1个参数", False) : Return False
                End If
            Case "erfc"
                If arry.Length = 1 Then
                    For e = 0 To m
                        z1.Real = ValueData(0, e, 0)
                        z1.Imag = ValueData(0, e, 1)
                        ' erfc is formed as 1 minus erf of the same input, which relies on Plural
                        ' accepting subtraction from a plain integer. For example, an input of 0
                        ' gives erf = 0 and therefore K(e, 0) = 1 and K(e, 1) = 0.
                        z0 = 1 - z0.PluralErf(z1)


                        K(e, 0) = z0.Real
                        K(e, 1) = z0.Imag
                    Next e
                Else : DispContant("Erfc只接收1个参数", False) : Return False
                End If
            Case "erfi" 'erfi(x)＝-i*erf(ix)
                '（1）Erfi(inf)=inf  i
                '（2）Erfi(-inf)=-inf  i
                '（3）Erfi(0)=0
                '（4）Erfi(z)=z+z^3/3+z^5/2!+z^7/7/3!+z^9/9/4!+z^11/11/5!+O(z^13)
                If arry.Length = 1 Then
                    For e = 0 To m
                        ' Multiplying z = x + iy by i gives -y + ix, so the real part of the
                        ' argument is loaded from the stored imaginary column with its sign
                        ' flipped, and the imaginary part is loaded from the stored real column.
                        z1.Real = -ValueData(0, e, 1)
                        z1.Imag = +ValueData(0, e, 0)
                        z0 = z0.PluralErf(z1)

                        ' The result is multiplied by -i: -i(a + bi) = b - ai, so the imaginary
                        ' part goes to the real column and the negated real part goes to the
                        ' imaginary column. For example, an input of 1 gives erf(i), whose real
                        ' part is 0, so the stored result is purely real.
                        K(e, 0) = +z0.Imag
                        K(e, 1) = -z0.Real
                    Next e
                Else : DispContant("Erfi只接收1个参数", False) : Return False
                End If
            ' Both spellings land in the same branch and call the same method.
            Case "ei", "expintegral"
                'exp-integral
                If arry.Length = 1 Then
                    For e = 0 To m
                        z1.Real = ValueData(0, e, 0)
                        z1.Imag = ValueData(0, e, 1)
                        z0 = z0.PluralEi(z1)

                        K(e, 0) = z0.Real
                        K(e, 1) = z0.Imag
                    Next e
                Else : DispContant("Ei只接收1个参数", False) : Return False
                End If

#Region "椭圆积分"
            ' With one argument this branch calls PluralEllipticIntegralE. With two arguments it
            ' calls the separate method PluralEllipticE, passing the arguments in input order.
            Case "elliptice"
                If arry.Length = 1 Then
                    For e = 0 To m
                        z1.Real = ValueData(0, e, 0)
                        z1.Imag = ValueData(0, e, 1)

                        z0 = z0.PluralEllipticIntegralE(z1)

                        K(e, 0) = z0.Real
                        K(e, 1) = z0.Imag
                    Next e
                ElseIf arry.Length = 2 Then
                    For e = 0 To m
                        z1.Real = ValueData(0, e, 0)
                        z1.Imag = ValueData(0, e, 1)

                        z2.Real = ValueData(1, e, 0)
                        z2.Imag = ValueData(1, e, 1)

                        z0 = z0.PluralEllipticE(z1, z2)

                        K(e, 0) = z0.Real
                        K(e, 1) = z0.Imag
                    Next e
                Else : DispContant("EllipticE只接收1-2个参数", False) : Return False
                End If
            Case "ellipticf"
                If arry.Length = 2 Then
                    For e = 0 To m
                        z1.Real = ValueData(0, e, 0)
                        z1.Imag = ValueData(0, e, 1)

                        z2.Real = ValueData(1, e, 0)
                        z2.Imag = ValueData(1, e, 1)

                        z0 = z0.PluralIncompleteEllipticIntegralF(z1, z2)

                        K(e, 0) = z0.Real
                        K(e, 1) = z0.Imag
                    Next e
                Else : DispContant("EllipticF只接收2个参数", False) : Return False
                End If
            Case "elliptick"
                '椭圆积分
                If arry.Length = 1 Then
                    For e = 0 To m
                        z1.Real = ValueData(0, e, 0)
                        z1.Imag = ValueData(0, e, 1)

                        z0 = z0.PluralEllipticIntegralK(z1)

                        K(e, 0) = z0.Real
                        K(e, 1) = z0.Imag
                    Next e
                Else : DispContant("EllipticK只接收1个参数", False) : Return False
                End If
            Case "ellipticpi"
                If arry.Length = 2 Then
                    For e = 0 To m
                        z1.Real = ValueData(0, e, 0)
                        z1.Imag = ValueData(0, e, 1)

                        z2.Real = ValueData(1, e, 0)
                        z2.Imag = ValueData(1, e, 1)
                        ' The two-argument form does not read a second input row into z3. Instead
                        ' it fixes z3 at π/2 + 0i and passes it as the middle argument, so inputs
                        ' (a, b) become the call (a, π/2, b). The three-argument form passes all
                        ' three inputs in their given order.
                        z3.Real = PI / 2
                        z3.Imag = 0

                        z0 = z0.PluralEllipticIntegralPi(z1, z3, z2)

                        K(e, 0) = z0.Real
                        K(e, 1) = z0.Imag
                    Next e
                ElseIf arry.Length = 3 Then
                    For e = 0 To m
                        z1.Real = ValueData(0, e, 0)
                        z1.Imag = ValueData(0, e, 1)

                        z2.Real = ValueData(1, e, 0)
                        z2.Imag = ValueData(1, e, 1)

                        z3.Real = ValueData(2, e, 0)
                        z3.Imag = ValueData(2, e, 1)

                        z0 = z0.PluralEllipticIntegralPi(z1, z2, z3)

                        K(e, 0) = z0.Real
                        K(e, 1) = z0.Imag
                    Next e
                Else : DispContant("EllipticPi只接收2-3个参数", False) : Return False
                End If

            Case "ellipticrc"
                If arry.Length = 2 Then
                    For e = 0 To m
                        z1.Real = ValueData(0, e, 0)
                        z1.Imag = ValueData(0, e, 1)

                        z2.Real = ValueData(1, e, 0)
                        z2.Imag = ValueData(1, e, 1)

                        z0 = z0.PluralEllipticRC(z1, z2)

                        K(e, 0) = z0.Real
                        K(e, 1) = z0.Imag

                    Next e
                Else : DispContant("EllipticRC只接收2个参数", False) : Return False
                End If
            Case "ellipticrd"
                If arry.Length = 3 Then
                    For e = 0 To m
                        z1.Real = ValueData(0, e, 0)
                        z1.Imag = ValueData(0, e, 1)

                        z2.Real = ValueData(1, e, 0)
                        z2.Imag = ValueData(1, e, 1)

                        z3.Real = ValueData(2, e, 0)
                        z3.Imag = ValueData(2, e, 1)

                        ' ellipticrd has no method of its own: the third input is passed twice, so
                        ' the four-argument RJ routine is evaluated with its last two arguments
                        ' equal. Changing this call would also change the result of every
                        ' ellipticrd evaluation.
                        z0 = z0.PluralEllipticRJ(z1, z2, z3, z3)

                        K(e, 0) = z0.Real
                        K(e, 1) = z0.Imag
                    Next e
                Else : DispContant("EllipticRD只接收3个参数", False) : Return False
                End If
            Case "ellipticrf"
                If arry.Length = 3 Then
                    For e = 0 To m
                        z1.Real = ValueData(0, e, 0)
                        z1.Imag = ValueData(0, e, 1)

                        z2.Real = ValueData(1, e, 0)
                        z2.Imag = ValueData(1, e, 1)

                        z3.Real = ValueData(2, e, 0)
                        z3.Imag = ValueData(2, e, 1)

                        ' The three inputs are passed to the RF routine in the order the caller
                        ' supplied them.
                        z0 = z0.PluralEllipticRF(z1, z2, z3)

                        K(e, 0) = z0.Real
                        K(e, 1) = z0.Imag
                    Next e
                Else : DispContant("EllipticRF只接收3个参数", False) : Return False
                End If
            Case "ellipticrg"
                If arry.Length = 3 Then
                    For e = 0 To m
                        z1.Real = ValueData(0, e, 0)
                        z1.Imag = ValueData(0, e, 1)

                        z2.Real = ValueData(1, e, 0)
                        z2.Imag = ValueData(1, e, 1)

                        z3.Real = ValueData(2, e, 0)
                        z3.Imag = ValueData(2, e, 1)

                        z0 = z0.PluralEllipticRG(z1, z2, z3)

                        K(e, 0) = z0.Real
                        K(e, 1) = z0.Imag

                    Next e
                Else : DispContant("EllipticRG只接收3个参数", False) : Return False
                End If
            Case "ellipticrj"
                If arry.Length = 4 Then
                    For e = 0 To m
                        z1.Real = ValueData(0, e, 0)
                        z1.Imag = ValueData(0, e, 1)

                        z2.Real = ValueData(1, e, 0)
                        z2.Imag = ValueData(1, e, 1)

                        z3.Real = ValueData(2, e, 0)
                        z3.Imag = ValueData(2, e, 1)

                        z4.Real = ValueData(3, e, 0)
                        z4.Imag = ValueData(3, e, 1)

                        ' This is the only branch in Run_e that uses z4, and it reads four input
                        ' rows per element.
                        z0 = z0.PluralEllipticRJ(z1, z2, z3, z4)

                        K(e, 0) = z0.Real
                        K(e, 1) = z0.Imag
                    Next e
                Else : DispContant("EllipticRJ只接收4个参数", False) : Return False
                End If
            Case "erdelyig"
                'erdelyiG := proc(z) option remember; `limit/sum`(gamma(k-z)/gamma(k),k=0..infinity) end;
                If arry.Length = 1 Then
                    For e = 0 To m
                        z1.Real = ValueData(0, e, 0)
                        z1.Imag = ValueData(0, e, 1)

                        ' Unlike the other branches, this method is invoked on z1 itself with no
                        ' arguments. The previous value of z0 is simply replaced by the result.
                        z0 = z1.PluralErdelyiG()

                        K(e, 0) = z0.Real
                        K(e, 1) = z0.Imag

                    Next e
                Else : DispContant("ErdelyiG只接收1个参数", False) : Return False
                End If
            Case Else
                ' The unrecognised name is appended to the message, and False is returned without
                ' touching K.
                DispContant("无法识别的函数:" + comment, False) : Return False
        End Select

        ' This line is reached only after a recognised branch has passed its arity check and
        ' written all m + 1 rows.
        Return True
    End Function
#End Region

    '第五段
    Private Function Run_f(ByRef z1 As Plural, ByRef z2 As Plural, ByRef z3 As Plural, ByRef z4 As Plural, ByRef z0 As Plural, ByRef m As Integer,
                        ByRef K(,) As Double, ByRef ValueData(,,) As Double, ByRef arry() As String,
                        ByRef comment As String) As Boolean
        ' This has the same contract as Run_e: the same row layout in ValueData and K, the same
        ' True/False result, and the same message for unknown names.
        Dim e As Integer
        Select Case comment
            '菲涅尔(Fresnel)积分
            Case "fresnelcosineintegral"
                'FresnelC(x) = Integrate[Cos[(Pi*y^2)/2], {y, 0, x}]
                If arry.Length = 1 Then
                    For e = 0 To m
                        z1.Real = ValueData(0, e, 0)
                        z1.Imag = ValueData(0, e, 1)
                        ' The integrand noted above is evaluated by PluralFresnelCosineIntegral,
                        ' called on z0 with the single input.
                        z0 = z0.PluralFresnelCosineIntegral(z1)

                        K(e, 0) = z0.Real
                        K(e, 1) = z0.Imag
                    Next e
                Else : DispContant("FresnelCosineIntegral只接收1个参数", False) : Return False
                End If
            Case "fresnelsineintegral"
                'FresnelS(x) = Integrate[Sin[(Pi*y^2)/2], {y, 0, x}]
                If arry.Length = 1 Then
                    For e = 0 To m
                        z1.Real = ValueData(0, e, 0)
                        z1.Imag = ValueData(0, e, 1)
                        ' This mirrors the cosine branch, with the sine form of the integrand
                        ' noted above.
                        z0 = z0.PluralFresnelSineIntegral(z1)

                        K(e, 0) = z0.Real
                        K(e, 1) = z0.Imag

                    Next e
                Else : DispContant("FresnelSineIntegral只接收1个参数", False) : Return False
                End If
            Case Else
                ' Any name not handled in this dispatcher is rejected here with the same message
                ' and return value as in Run_e.
                DispContant("无法识别的函数:" + comment, False) : Return False
        End Select

        Return True
    End Function

    '第六段
    Private Function Run_h(ByRef z1 As Plural, ByRef z2 As Plural, ByRef z3 As Plural, ByRef z4 As Plural, ByRef z0 As Plural, ByRef m As Integer,
                        ByRef K(,) As Double, ByRef ValueData(,,) As Double, ByRef arry() As String,
                        ByRef comment As String) As Boolean
        ' This has the same contract as Run_e and Run_f. Several branches here pass Nothing for an
        ' optional trailing argument when the caller supplies fewer inputs.
        Dim e As Integer
        Select Case comment
            Case "hankel1"
                If arry.Length = 2 Then
                    For e = 0 To m
                        z1.Real = ValueData(0, e, 0)
                        z1.Imag = ValueData(0, e, 1)

                        z2.Real = ValueData(1, e, 0)
                        z2.Imag = ValueData(1, e, 1)

                        ' The method is called on z1 and also receives z1 as its first argument.
                        ' True is the flag that differs from the hankel2 branch, and with only two
                        ' inputs the optional last argument is Nothing.
                        z0 = z1.PluralHankel(z1, z2, True, Nothing)

                        K(e, 0) = z0.Real
                        K(e, 1) = z0.Imag
                    Next e
                ElseIf arry.Length = 3 Then
                    For e = 0 To m
                        z1.Real = ValueData(0, e, 0)
                        z1.Imag = ValueData(0, e, 1)

                        z2.Real = ValueData(1, e, 0)
                        z2.Imag = ValueData(1, e, 1)

                        z3.Real = ValueData(2, e, 0)
                        z3.Imag = ValueData(2, e, 1)

                        ' With three inputs, the third one is passed in place of Nothing, and the
                        ' True flag is unchanged.
                        z0 = z1.PluralHankel(z1, z2, True, z3)

                        K(e, 0) = z0.Real
                        K(e, 1) = z0.Imag
                    Next e
                Else : DispContant("Hankel1只接收2-3个参数", False) : Return False
                End If
            Case "hankel2"
                'Hankel函数
                'H^2_\alpha\left( z \right)
                If arry.Length = 2 Then
                    For e = 0 To m
                        z1.Real = ValueData(0, e, 0)
                        z1.Imag = ValueData(0, e, 1)

                        z2.Real = ValueData(1, e, 0)
                        z2.Imag = ValueData(1, e, 1)
                        ' This branch is identical to the hankel1 branch except that the Boolean
                        ' flag is False.
                        z0 = z1.PluralHankel(z1, z2, False, Nothing)

                        K(e, 0) = z0.Real
                        K(e, 1) = z0.Imag
                    Next e
                ElseIf arry.Length = 3 Then
                    For e = 0 To m
                        z1.Real = ValueData(0, e, 0)
                        z1.Imag = ValueData(0, e, 1)

                        z2.Real = ValueData(1, e, 0)
                        z2.Imag = ValueData(1, e, 1)

                        z3.Real = ValueData(2, e, 0)
                        z3.Imag = ValueData(2, e, 1)
                        ' The three-input hankel2 form forwards z3 together with the False flag.
                        z0 = z1.PluralHankel(z1, z2, False, z3)
                        K(e, 0) = z0.Real
                        K(e, 1) = z0.Imag

                    Next e
                Else : DispContant("Hankel2只接收2-3个参数", False) : Return False
                End If

            Case "harmonischezahlen"

                '调和数1+1/2+...+1/n
                If arry.Length = 1 Then
                    For e = 0 To m
                        z1.Real = ValueData(0, e, 0)
                        z1.Imag = ValueData(0, e, 1)
                        ' The single input is passed through unchanged, including any imaginary
                        ' part, so non-integer and complex inputs reach PluralHarmonischeZahlen
                        ' directly.
                        z0 = z1.PluralHarmonischeZahlen(z1)
                        'https://mathworld.wolfram.com/HarmonicNumber.html
                        K(e, 0) = z0.Real
                        K(e, 1) = z0.Imag
                    Next e
                Else : DispContant("HarmonischeZahlen只接收1个参数", False) : Return False
                End If

            Case "hurwitzzeta"
                If arry.Length = 2 Then
                    For e = 0 To m
                        z1.Real = ValueData(0, e, 0)
                        z1.Imag = ValueData(0, e, 1)

                        z2.Real = ValueData(1, e, 0)
                        z2.Imag = ValueData(1, e, 1)
                        ' The two inputs go to PluralHurwitzZeta in the order the caller supplied
                        ' them.
                        z0 = z1.PluralHurwitzZeta(z1, z2)
                        K(e, 0) = z0.Real
                        K(e, 1) = z0.Imag
                    Next e
                Else : DispContant("HurwitzZeta只接收2个参数", False) : Return False
                End If
            Case "heumanlambda"
                '            https://www.researchgate.net/publication/330725441_Calculation_of_Heuman_Lambda_Function
                '            According to the original definition of Heuman's lambda function Λ0 (ϕ, k):
                If arry.Length = 2 Then
                    For e = 0 To m
                        z1.Real = ValueData(0, e, 0)
                        z1.Imag = ValueData(0, e, 1)

                        z2.Real = ValueData(1, e, 0)
                        z2.Imag = ValueData(1, e, 1)

                        ' Exactly two inputs are required, and they are forwarded in order with no
                        ' defaults.
                        z0 = z1.PluralHeumanLambda(z1, z2)

                        K(e, 0) = z0.Real
                        K(e, 1) = z0.Imag
                    Next e
                Else : DispContant("HeumanLambda只接收2个参数", False) : Return False
                End If

            Case "hyperfactorial"
                '超阶乘
                If arry.Length = 1 Then
                    For e = 0 To m
                        z1.Real = ValueData(0, e, 0)
                        z1.Imag = ValueData(0, e, 1)

                        ' The method is called on z1 with z1 as its argument, in the same pattern
                        ' as the other branches of Run_h.
                        z0 = z1.PluralHyperFactorial(z1)

                        K(e, 0) = z0.Real
                        K(e, 1) = z0.Imag
                    Next e
                Else : DispContant("HyperFactorial只接收1个参数", False) : Return False
                End If
            Case "hyperboliccosineintegral"
                If arry.Length = 1 Then
                    For e = 0 To m
                        z1.Real = ValueData(0, e, 0)
                        z1.Imag = ValueData(0, e, 1)

                        ' The long name hyperboliccosineintegral is dispatched to PluralChi, and
                        ' the next branch dispatches hyperbolicsineintegral to PluralShi. Both
                        ' accept only one argument.
                        z0 = z1.PluralChi(z1)

                        K(e, 0) = z0.Real
                        K(e, 1) = z0.Imag
                    Next e
                Else : DispContant("HyperbolicCosineIntegral只接收1个参数", False) : Return False
                End If
            Case "hyperbolicsineintegral"
                If arry.Length = 1 Then
                    For e = 0 To m
                        z1.Real = ValueData(0, e, 0)
                        z1.Imag = ValueData(0, e, 1)

                        z0 = z1.PluralShi(z1)

                        K(e, 0) = z0.Real
                        K(e, 1) = z0.Imag
                    Next e
                Else : DispContant("HyperbolicSineIntegral只接收1个参数", False) : Return False
                End If
            Case "hypergeometric2f1"
                '超几何
                If arry.Length = 4 Then
                    For e = 0 To m
                        z1.Real = ValueData(0, e, 0)
                        z1.Imag = ValueData(0, e, 1)

                        z2.Real = ValueData(1, e, 0)
                        z2.Imag = ValueData(1, e, 1)

                        z3.Real = ValueData(2, e, 0)
                        z3.Imag = ValueData(2, e, 1)

                        z4.Real = ValueData(3, e, 0)
                        z4.Imag = ValueData(3, e, 1)
                        ' All four inputs are forwarded in order. The constants 4000 and False are
                        ' passed unchanged for every element; neither of them comes from the
                        ' input.
                        z0 = z1.Hypergeometric2F1(z1, z2, z3, z4, 4000, False)

                        K(e, 0) = z0.Real
                        K(e, 1) = z0.Imag
                    Next e
                Else : DispContant("Hypergeometric2F1只接收4个参数", False) : Return False
                End If
            Case "hypergeometricm"
                '第4章特殊函数(The hypergeometric M)
                If arry.Length = 3 Then
                    For e = 0 To m
                        z1.Real = ValueData(0, e, 0)
                        z1.Imag = ValueData(0, e, 1)

                        z2.Real = ValueData(1, e, 0)
                        z2.Imag = ValueData(1, e, 1)
                        z3.Real = ValueData(2, e, 0)
                        z3.Imag = ValueData(2, e, 1)

                        ' With three inputs the optional fourth argument is Nothing. The
                        ' four-input form below passes z4 instead, and nothing else changes.
                        z0 = z1.PluralConfluentHypergeometricM(z1, z2, z3, Nothing)

                        K(e, 0) = z0.Real
                        K(e, 1) = z0.Imag
                    Next e
                ElseIf arry.Length = 4 Then
                    For e = 0 To m
                        z1.Real = ValueData(0, e, 0)
                        z1.Imag = ValueData(0, e, 1)

                        z2.Real = ValueData(1, e, 0)
                        z2.Imag = ValueData(1, e, 1)

                        z3.Real = ValueData(2, e, 0)
                        z3.Imag = ValueData(2, e, 1)

                        z4.Real = ValueData(3, e, 0)
                        z4.Imag = ValueData(3, e, 1)

                        z0 = z1.PluralConfluentHypergeometricM(z1, z2, z3, z4)

                        K(e, 0) = z0.Real
                        K(e, 1) = z0.Imag
                    Next e
                Else : DispContant("HypergeometricM只接收3-4个参数", False) : Return False
                End If
            Case "hypergeometricu"
                '第4章特殊函数(The hypergeometric U -- Tricomi function)
                If arry.Length = 3 Then
                    For e = 0 To m
                        z1.Real = ValueData(0, e, 0)
                        z1.Imag = ValueData(0, e, 1)

                        z2.Real = ValueData(1, e, 0)
                        z2.Imag = ValueData(1, e, 1)

                        z3.Real = ValueData(2, e, 0)
                        z3.Imag = ValueData(2, e, 1)

                        ' This follows the same three- or four-argument pattern as
                        ' hypergeometricm, but calls PluralConfluentHypergeometricU.
                        z0 = z1.PluralConfluentHypergeometricU(z1, z2, z3, Nothing)

                        K(e, 0) = z0.Real
                        K(e, 1) = z0.Imag
                    Next e
                ElseIf arry.Length = 4 Then
                    For e = 0 To m
                        z1.Real = ValueData(0, e, 0)
                        z1.Imag = ValueData(0, e, 1)
                        z2.Real = ValueData(1, e, 0)
                        z2.Imag = ValueData(1, e, 1)
                        z3.Real = ValueData(2, e, 0)
                        z3.Imag = ValueData(2, e, 1)
                        z4.Real = ValueData(3, e, 0)
                        z4.Imag = ValueData(3, e, 1)
                        ' In the four-input form, every input row is read before the call, and the
                        ' result is written back to row e.
                        z0 = z1.PluralConfluentHypergeometricU(z1, z2, z3, z4)
                        K(e, 0) = z0.Real
                        K(e, 1) = z0.Imag
                    Next e
                Else : DispContant("HypergeometricU只接收3-4个参数", False) : Return False
                End If
            Case Else
                ' Names that belong to the other dispatchers are also rejected here, because each
                ' dispatcher only recognises its own group.
                DispContant("无法识别的函数:" + comment, False) : Return False
        End Select

        ' Success is reported only after the chosen branch has filled rows 0 to m of K.
        Return True

    End Function
#End Region

End Class
