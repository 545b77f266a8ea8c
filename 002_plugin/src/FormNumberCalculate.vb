' Dispatches a calculator command, given by name, to the matching numeric routine of the form once
' its argument count is checked. The name is compared with lowercase labels. Names starting with
' "bg" go through the first Select, after which the method returns; all other names reach a second
' Select of special functions. A matched branch hands the argument strings in arry to one worker,
' such as BigNumberFunction with an operation code, EulerOrCatalan with a mode or GetPiOrE with a
' key, usually forwarding Names(0), or else reports an arity message through DispContant. An
' unmatched name sets IsRun to True so that the caller can route the command elsewhere.
Partial Public Class FormNumber
    Inherits Form

    ''' <summary>
    ''' comment is the command name, arry holds the argument strings and n is how many there are. A
    ''' branch reads arry only at indexes below the count it has just accepted, so arry must hold at
    ''' least n entries. The only parameter written here is IsRun, which is set to True only by the
    ''' two Case Else branches; otherwise it keeps whatever value the caller gave it.
    ''' </summary>
    Private Sub Case_b(ByRef comment As String, ByRef arry() As String, ByRef n As Integer, ByRef IsRun As Boolean, ByRef e As System.Windows.Forms.KeyEventArgs)
        ' The "bg" prefix splits the command space in two: every such name is settled inside this
        ' block, and the Return below stops it from reaching the second Select.
        If comment.StartsWith("bg") Then
            ' Each label is the full lowercase command name. Most branches accept exactly one
            ' count and fall to DispContant(…, False) for any other count.
            Select Case comment
                Case "bgsqrt"
                    ' The argument count picks default strings for the parameters the user left
                    ' out.
                    Select Case n
                        Case 1
                            ' One argument: for "x" the call is BgSqrt2("x", "2", "50", Names(0)),
                            ' so the second and third slots are filled with fixed defaults.
                            BgSqrt2(arry(0), "2", "50", Names(0))
                        Case 2
                            ' Two arguments: the user's second value goes to the third slot and
                            ' "2" stays in the second slot.
                            BgSqrt2(arry(0), "2", arry(1), Names(0))
                        Case 3
                            ' Three arguments: the order is swapped, so arry(2) fills the second
                            ' slot and arry(1) the third. For inputs a, b, c the call is
                            ' BgSqrt2(a, c, b, Names(0)).
                            BgSqrt2(arry(0), arry(2), arry(1), Names(0))

                        ' Zero arguments or more than three end here, and nothing is computed.
                        Case Else
                            DispContant("bgsqrt只接受1-3个参数", False)
                    End Select
                ' Takes a single value, which is forwarded alone with no Names(0).
                Case "bgintegerexpression"
                    If n = 1 Then
                        '将正整数转化成整数表达式
                        BgIntegerExpression(arry(0))
                    Else
                        DispContant("BgIntegerExpression只接受1个参数", False)
                    End If
                ' This branch and bgisprime share BigIsSqureNumber and differ only in the mode, 1
                ' here and 2 there, with an empty third argument in both.
                Case "bgisperfectsquare"
                    If n = 1 Then
                        '这个数是否是平方数
                        BigIsSqureNumber(arry(0), 1, "")
                    Else
                        DispContant("BgIsPerfectSquare只接受1个参数", False)
                    End If
                ' BigNumberFunction always takes three strings, an integer operation code and
                ' Names(0). The code picks the operation, and the strings are either user input or
                ' fixed defaults.
                Case "bgexp"
                    If n = 1 Then
                        ' The single user value is the first string, and "2" and "45" are fixed.
                        ' The operation code is 100.
                        BigNumberFunction(arry(0), "2", "45", 100, Names(0))

                    Else
                        DispContant("bgexp只接受1个参数", False)
                    End If
                ' Uses the same routine as bgisperfectsquare, with mode 2 in place of 1.
                Case "bgisprime"
                    If n = 1 Then
                        '检查素数
                        BigIsSqureNumber(arry(0), 2, "")
                    Else
                        DispContant("BgIsPrime函数只接收1个参数", False)
                    End If
                ' Both arguments are passed in order together with Names(0).
                Case "bgcombination"
                    If n = 2 Then
                        '组合
                        Combination(arry(0), arry(1), Names(0))
                    Else
                        DispContant("BgCombination只接受2个参数", False)
                    End If
                ' Binary arithmetic uses operation codes 1 for add, 2 for sub and 3 for mul, with
                ' both operands in order and "0" as the third string.
                Case "bgadd"
                    If n = 2 Then
                        BigNumberFunction(arry(0), arry(1), "0", 1, Names(0))

                    Else
                        DispContant("bgadd只接受2个参数", False)
                    End If
                ' The user's one value goes to the third string and the first two are fixed at "1"
                ' and "2". Code 103 selects the operation.
                Case "bgconstantpi" '原始圆周率
                    If n = 1 Then
                        '圆周率
                        BigNumberFunction("1", "2", arry(0), 103, Names(0))

                    Else
                        DispContant("BgConstantPi只接受1个参数", False)
                    End If
                ' The value is the first string, with "1" and "4" fixed, under operation code 520.
                Case "bgtofraction"
                    If n = 1 Then
                        '转分数
                        BigNumberFunction(arry(0), "1", "4", 520, Names(0))

                    Else
                        DispContant("BgToFraction只接受1个参数", False)
                    End If
                ' The integer sequences share EulerOrCatalan(value, Names(0), extra, mode). The
                ' modes are 1 here, 2 catalan, 5 pell, 6 lucas, 7 fibonacci and 8 jacobsthal, and
                ' these single-argument modes pass "" as extra.
                Case "bgeulernumber"
                    If n = 1 Then
                        '欧拉数
                        EulerOrCatalan(arry(0), Names(0), "", 1)
                    Else
                        DispContant("BgEulerNumber只接受1个参数", False)
                    End If
                Case "bgcatalannumber"
                    If n = 1 Then
                        '卡特兰数
                        EulerOrCatalan(arry(0), Names(0), "", 2)
                    Else
                        DispContant("BgCatalanNumber只接受1个参数", False)
                    End If
                Case "bgpellnumber" '佩尔数
                    If n = 1 Then

                        EulerOrCatalan(arry(0), Names(0), "", 5)
                    Else
                        DispContant("BgPellNumber只接受1个参数", False)
                    End If
                Case "bglucasnumber" '卢卡斯数
                    If n = 1 Then
                        EulerOrCatalan(arry(0), Names(0), "", 6)
                    Else
                        DispContant("BgLucasNumber只接受1个参数", False)
                    End If
                Case "bgjacobsthalnumber" '雅各布斯塔尔数
                    If n = 1 Then

                        EulerOrCatalan(arry(0), Names(0), "", 8)
                    Else
                        DispContant("BgJacobsthalNumber只接受1个参数", False)
                    End If
                ' The named constants share GetPiOrE(value, key, Names(0)). The key string is
                ' passed exactly as written, including its mixed casing such as "Glaishe" and
                ' "Silver", so any matching on it happens inside GetPiOrE.
                Case "bgconstantapery" 'apery常数
                    If n = 1 Then

                        '0-1
                        GetPiOrE(arry(0), "apery", Names(0))
                    Else
                        DispContant("BgConstantApery只接受0-1个参数", False)
                    End If
                Case "bgconstantglaishe"
                    If n = 1 Then

                        '0-1
                        GetPiOrE(arry(0), "Glaishe", Names(0))
                    Else
                        DispContant("BgConstantGlaishe只接受0-1个参数", False)
                    End If
                Case "bgconstantdelian" '倍立方常数
                    If n = 1 Then

                        '0-1
                        GetPiOrE(arry(0), "delian", Names(0))
                    Else
                        DispContant("BgConstantDelian只接受0-1个参数", False)
                    End If
                Case "bgconstanteuler"
                    If n = 1 Then

                        '0-1
                        GetPiOrE(arry(0), "euler", Names(0))
                    Else
                        DispContant("BgConstantEuler只接受0-1个参数", False)
                    End If
                Case "bgconstantcatalan"
                    If n = 1 Then

                        '0-1
                        GetPiOrE(arry(0), "catalan", Names(0))
                    Else
                        DispContant("BgConstantCatalan只接受0-1个参数", False)
                    End If
                Case "bgconstantgoldenratio"
                    If n = 1 Then

                        '0-1
                        GetPiOrE(arry(0), "goldenratio", Names(0))
                    Else
                        DispContant("BgConstantGoldenRatio只接受0-1个参数", False)
                    End If
                ' Follows the same layout as bgconstantpi: fixed "1" and "2", the user value
                ' third, and operation code 104 in place of 103.
                Case "bgconstante" '原始e
                    If n = 1 Then
                        'e
                        BigNumberFunction("1", "2", arry(0), 104, Names(0))

                    Else
                        DispContant("BgConstantE只接受0-1个参数", False)
                    End If
                Case "bgconstantsilver"
                    If n = 1 Then
                        '0-1
                        GetPiOrE(arry(0), "Silver", Names(0))
                    Else
                        DispContant("BgConstantSilver只接受0-1个参数", False)
                    End If
                Case "bgconstantsoldner"
                    If n = 1 Then
                        '0-1
                        GetPiOrE(arry(0), "Soldner", Names(0))
                    Else
                        DispContant("BgConstantSoldner只接受0-1个参数", False)
                    End If
                Case "bgconstanttribonacci"
                    If n = 1 Then

                        GetPiOrE(arry(0), "Tribonacci", Names(0))
                    Else
                        DispContant("BgConstantTribonacci只接受0-1个参数", False)
                    End If
                Case "bgfibonaccinumber"
                    If n = 1 Then
                        '斐波那契数列
                        EulerOrCatalan(arry(0), Names(0), "", 7)
                    Else
                        DispContant("BgFibonacciNumber只接受1个参数", False)
                    End If
                ' The two Stirling commands use EulerOrCatalan modes 3 and 4. For these modes
                ' arry(1) fills the extra slot that the single-argument sequences leave empty.
                Case "bgstirling2"
                    If n = 2 Then
                        EulerOrCatalan(arry(0), Names(0), arry(1), 3)
                    Else
                        DispContant("BgStirling2只接受2个参数", False)
                    End If
                Case "bgstirling"
                    If n = 2 Then
                        EulerOrCatalan(arry(0), Names(0), arry(1), 4)
                    Else
                        DispContant("BgStirling只接受2个参数", False)
                    End If
                ' Subtraction takes the operands in the order given, so bgsub a b passes a first
                ' and b second.
                Case "bgsub"
                    If n = 2 Then
                        BigNumberFunction(arry(0), arry(1), "0", 2, Names(0))

                    Else
                        DispContant("bgsub只接受2个参数", False)
                    End If
                Case "bgmul"
                    If n = 2 Then
                        BigNumberFunction(arry(0), arry(1), "0", 3, Names(0))

                    Else
                        DispContant("bgmul只接受2个参数", False)
                    End If
                ' Both operand strings are empty, and the single user value is the third string,
                ' under operation code 21.
                Case "bgrand"
                    If n = 1 Then
                        BigNumberFunction("", "", arry(0), 21, Names(0))
                    Else
                        DispContant("bgrand只接受1个参数", False)
                    End If

                ' Division uses operation code 4 for both counts. Only the third string changes
                ' between them.
                Case "bgdiv"
                    If n = 2 Then
                        ' With two arguments the third string defaults to "100". With three, as in
                        ' the next branch, the user's arry(2) replaces it, so bgdiv 1 3 7 passes
                        ' "7".
                        BigNumberFunction(arry(0), arry(1), "100", 4, Names(0))
                    ElseIf n = 3 Then
                        '真分数
                        BigNumberFunction(arry(0), arry(1), arry(2), 4, Names(0))
                    Else
                        DispContant("bgdiv只接受2-3个参数", False)
                    End If
                ' Powers go to a separate routine, BigNumberPow2, and not to a BigNumberFunction
                ' code.
                Case "bgpow"
                    If n = 2 Then
                        BigNumberPow2(arry(0), arry(1), Names(0))
                    Else
                        DispContant("bgpow只接受2个参数", False)
                    End If
                ' Operation code 5 with either two values or one.
                Case "bgfactorial"
                    If n = 2 Then
                        BigNumberFunction(arry(0), arry(1), "100", 5, Names(0))
                    ElseIf n = 1 Then
                        ' With one argument the value moves into the second slot and "1" fills the
                        ' first, giving BigNumberFunction("1", "10", "0", 5, …) for an input of
                        ' 10.
                        BigNumberFunction("1", arry(0), "0", 5, Names(0))
                    Else
                        DispContant("BgFactorial只接受1-2个参数", False)
                    End If
                ' Operation code 101. Here the single-argument form keeps the value first and
                ' fills the second slot with "30", which is the reverse of bgfactorial's layout.
                Case "bgfactorialfast"
                    If n = 2 Then
                        BigNumberFunction(arry(0), arry(1), "100", 101, Names(0))
                    ElseIf n = 1 Then
                        BigNumberFunction(arry(0), "30", "0", 101, Names(0))
                    Else
                        DispContant("BgFactorialFast只接受1-2个参数", False)
                    End If
                ' Uses the same "30" and "0" defaults as the single-argument fast factorial, under
                ' operation code 102.
                Case "bggamma"
                    If n = 1 Then
                        BigNumberFunction(arry(0), "30", "0", 102, Names(0))
                    Else
                        DispContant("BgGamma只接受1个参数", False)
                    End If
                ' Operation code 50. The third string is "1" in both forms, and the two-argument
                ' form passes "1" where the other factorial commands pass "100".
                Case "bgfactorials"
                    If n = 2 Then
                        BigNumberFunction(arry(0), arry(1), "1", 50, Names(0))
                    ElseIf n = 1 Then
                        ' As with bgfactorial, a lone argument becomes the second string after a
                        ' leading "1".
                        BigNumberFunction("1", arry(0), "1", 50, Names(0))

                    Else
                        DispContant("BgFactorials只接受1-2个参数", False)
                    End If
                ' BigNumberGCD receives the whole arry, not single elements. Mode 1 is used here
                ' with two entries, and mode 2 in the next branch with three.
                Case "bgextendgcd" '扩展欧几里得定理
                    If n = 2 Then
                        BigNumberGCD(arry, 1)
                    Else
                        DispContant("BgExtendgcd只接受2个参数", False)
                    End If
                Case "bginequationtwo1"
                    If n = 3 Then
                        BigNumberGCD(arry, 2)
                    Else
                        DispContant("BgInEquationTwo1只接受3个参数", False)
                    End If
                ' gcd, mod and lcm use operation codes 6, 7 and 8, each with "100" as the third
                ' string.
                Case "bggcd"
                    If n = 2 Then
                        BigNumberFunction(arry(0), arry(1), "100", 6, Names(0))
                    Else
                        DispContant("Bggcd只接受2个参数", False)
                    End If
                ' With two arguments mod goes through BigNumberFunction code 7, and with three it
                ' switches to BgModN with all three values in order.
                Case "bgmod"
                    If n = 2 Then
                        BigNumberFunction(arry(0), arry(1), "100", 7, Names(0))
                    ElseIf n = 3 Then
                        BgModN(arry(0), arry(1), arry(2), Names(0))
                    Else
                        DispContant("BgMod只接受1-2个参数", False)
                    End If
                Case "bglcm"
                    If n = 2 Then
                        BigNumberFunction(arry(0), arry(1), "100", 8, Names(0))
                    Else
                        DispContant("Bglcm只接受1个参数", False)
                    End If
                ' No count check is made here. The full array goes to BgLineCongEquation, so that
                ' routine must handle any number of arguments itself.
                Case "bglinecongequation"
                    BgLineCongEquation(arry)
                ' The trigonometric and hyperbolic commands pass an empty second string and a
                ' fixed third string. That string is "100" for sin, "269" for cos and "500" for
                ' the rest.
                Case "bgsin"
                    If n = 1 Then
                        BigNumberFunction(arry(0), "", "100", 16, Names(0))
                    Else
                        DispContant("BgSin只接受1个参数", False)
                    End If
                ' Cos uses operation code 17, next to sin at 16, tan at 18 and cot at 19.
                Case "bgcos"
                    If n = 1 Then
                        BigNumberFunction(arry(0), "", "269", 17, Names(0))
                    Else
                        DispContant("BgCos只接受1个参数", False)
                    End If
                Case "bgtan"
                    If n = 1 Then
                        BigNumberFunction(arry(0), "", "500", 18, Names(0))
                    Else
                        DispContant("bgtan只接受1个参数", False)
                    End If
                ' Inverse trigonometric functions use operation codes 30 to 33, in the order atan,
                ' acot, asin, acos.
                Case "bgatan"
                    If n = 1 Then
                        BigNumberFunction(arry(0), "", "500", 30, Names(0))
                    Else
                        DispContant("BgAtan只接受1个参数", False)
                    End If
                Case "bgacot"
                    If n = 1 Then
                        BigNumberFunction(arry(0), "", "500", 31, Names(0))
                    Else
                        DispContant("BgAcot只接受1个参数", False)
                    End If
                Case "bgasin"
                    If n = 1 Then
                        BigNumberFunction(arry(0), "", "500", 32, Names(0))
                    Else
                        DispContant("BgAsin只接受1个参数", False)
                    End If
                Case "bgacos"
                    If n = 1 Then
                        BigNumberFunction(arry(0), "", "500", 33, Names(0))
                    Else
                        DispContant("BgAcos只接受1个参数", False)
                    End If
                ' The inverse hyperbolic functions use operation codes 60 to 63 and the plain
                ' hyperbolic ones use 70 to 73, each block in the order sin, cos, tan, cot.
                Case "bgasinh"
                    If n = 1 Then
                        BigNumberFunction(arry(0), "", "500", 60, Names(0))
                    Else
                        DispContant("BgAsinh只接受1个参数", False)
                    End If
                Case "bgacosh"
                    If n = 1 Then
                        BigNumberFunction(arry(0), "", "500", 61, Names(0))
                    Else
                        DispContant("BgAcosh只接受1个参数", False)
                    End If
                Case "bgatanh"
                    If n = 1 Then
                        BigNumberFunction(arry(0), "", "500", 62, Names(0))
                    Else
                        DispContant("BgAtanh只接受1个参数", False)
                    End If
                Case "bgacoth"
                    If n = 1 Then
                        BigNumberFunction(arry(0), "", "500", 63, Names(0))
                    Else
                        DispContant("BgAcoth只接受1个参数", False)
                    End If
                Case "bgsinh"
                    If n = 1 Then
                        BigNumberFunction(arry(0), "", "500", 70, Names(0))
                    Else
                        DispContant("BgSinh只接受1个参数", False)
                    End If
                Case "bgcosh"
                    If n = 1 Then
                        BigNumberFunction(arry(0), "", "500", 71, Names(0))
                    Else
                        DispContant("BgCosh只接受1个参数", False)
                    End If
                Case "bgtanh"
                    If n = 1 Then
                        BigNumberFunction(arry(0), "", "500", 72, Names(0))
                    Else
                        DispContant("BgTanh只接受1个参数", False)
                    End If
                Case "bgcoth"
                    If n = 1 Then
                        BigNumberFunction(arry(0), "", "500", 73, Names(0))
                    Else
                        DispContant("BgCoth只接受1个参数", False)
                    End If
                ' Operation code 34 in every form. Missing values default to "1" for the second
                ' string and "100" for the third.
                Case "bgcontinuemul"
                    Select Case n
                        Case 1
                            BigNumberFunction(arry(0), "1", "100", 34, Names(0))
                        Case 2
                            BigNumberFunction(arry(0), arry(1), "100", 34, Names(0))
                        Case 3
                            BigNumberFunction(arry(0), arry(1), arry(2), 34, Names(0))
                        Case Else
                            DispContant("BgContinueMul只接受1-3个参数", False)
                    End Select

                ' The two logarithms use operation codes 40 and 41. They share "1" and "100" as
                ' fixed second and third strings.
                Case "bglog"
                    If n = 1 Then
                        BigNumberFunction(arry(0), "1", "100", 40, Names(0))
                    Else
                        DispContant("BgLog只接受1个参数", False)
                    End If
                Case "bgcot"
                    If n = 1 Then
                        BigNumberFunction(arry(0), "", "500", 19, Names(0))
                    Else
                        DispContant("BgCot只接受1个参数", False)
                    End If
                Case "bglog10"
                    If n = 1 Then
                        BigNumberFunction(arry(0), "1", "100", 41, Names(0))
                    Else
                        DispContant("BgLog10只接受1个参数", False)
                    End If
                ' Base conversions use operation codes 9 to 14, with an empty second string. Where
                ' two arguments are accepted, arry(1) replaces the default "100" third string.
                Case "bg2to10"
                    If n = 1 Then
                        BigNumberFunction(arry(0), "", "100", 9, Names(0))
                    ElseIf n = 2 Then
                        BigNumberFunction(arry(0), "", arry(1), 9, Names(0))
                    Else
                        DispContant("Bg2to10只接受1-2个参数", False)
                    End If
                ' The conversions from base 2 to 16 and from 16 to 2 accept only one argument, so
                ' their third string is always "100".
                Case "bg2to16" '二进制转十六进制
                    If n = 1 Then
                        BigNumberFunction(arry(0), "", "100", 10, Names(0))
                    Else
                        DispContant("Bg2to16只接受1个参数", False)
                    End If
                Case "bg10to2" '十进制转二进制
                    If n = 1 Then
                        BigNumberFunction(arry(0), "", "100", 11, Names(0))
                    ElseIf n = 2 Then
                        BigNumberFunction(arry(0), "", arry(1), 11, Names(0))
                    Else
                        DispContant("Bg10to2只接受1-2个参数", False)
                    End If
                Case "bg10to16" '十进制转十六进制
                    If n = 1 Then
                        BigNumberFunction(arry(0), "", "100", 12, Names(0))
                    ElseIf n = 2 Then
                        BigNumberFunction(arry(0), "", arry(1), 12, Names(0))
                    Else
                        DispContant("Bg10to16只接受1-2个参数", False)
                    End If
                Case "bg16to2" '十六进制转二进制
                    If n = 1 Then
                        BigNumberFunction(arry(0), "", "100", 13, Names(0))
                    Else
                        DispContant("Bg16to2只接受1个参数", False)
                    End If
                Case "bg16to10" '十六进制转十进制
                    If n = 1 Then
                        BigNumberFunction(arry(0), "", "100", 14, Names(0))
                    ElseIf n = 2 Then
                        BigNumberFunction(arry(0), "", arry(1), 14, Names(0))
                    Else
                        DispContant("Bg16to10只接受1-2个参数", False)
                    End If
                ' Code 20 with third string "0" and an empty second string.
                Case "bgroot"
                    If n = 1 Then
                        '开根号
                        BigNumberFunction(arry(0), "", "0", 20, Names(0))
                    Else
                        DispContant("BgRoot只接受1个参数", False)
                    End If
                ' Bitwise commands go to BitCompute with mode 1 for and, 2 for or, 3 for xor and 4
                ' for not. The two-argument and three-argument branches make the same call, and
                ' only arry(0) and arry(1) are forwarded.
                Case "bgand"
                    If n = 2 Then
                        BitCompute(arry(0), arry(1), 1, Names(0))
                    ElseIf n = 3 Then
                        BitCompute(arry(0), arry(1), 1, Names(0))
                    Else
                        DispContant("BgAnd只接受1-2个参数", False)
                    End If
                Case "bgor"
                    If n = 2 Then
                        BitCompute(arry(0), arry(1), 2, Names(0))
                    ElseIf n = 3 Then
                        BitCompute(arry(0), arry(1), 2, Names(0))
                    Else
                        DispContant("BgOr只接受1-2个参数", False)
                    End If
                Case "bgxor"
                    If n = 2 Then
                        BitCompute(arry(0), arry(1), 3, Names(0))
                    ElseIf n = 3 Then
                        BitCompute(arry(0), arry(1), 3, Names(0))
                    Else
                        DispContant("BgXor只接受1-2个参数", False)
                    End If
                ' The unary bitwise command passes "" as the second operand.
                Case "bgnot"
                    If n = 1 Then
                        BitCompute(arry(0), "", 4, Names(0))
                    Else
                        DispContant("BgNot只接受1个参数", False)
                    End If
                ' An unknown "bg" name sets IsRun and still returns below, so it is never tried
                ' against the second Select.
                Case Else
                    IsRun = True
            End Select
            ' Without this Return a "bg" name that matched would go on to the second Select. There
            ' it would fall to its Case Else and set IsRun even though it had been handled.
            Return
        End If
        ' Only names without the "bg" prefix reach here. Unmatched names again end in IsRun =
        ' True.
        Select Case comment
            ' Beta uses two overloads. Two arguments call Beta(a, b, Names(0)), and three call the
            ' five-parameter form with mode 1.
            Case "beta"
                If n = 2 Then
                    Beta(arry(0), arry(1), Names(0))
                ElseIf n = 3 Then
                    Beta(arry(0), arry(1), arry(2), Names(0), 1)
                Else
                    DispContant("Beta只接受2-3个参数", False)
                End If
            ' The four Bessel kinds share TwoParamFun. Only the ModuleFun2.APIFunType_E member
            ' differs, and both arguments are passed in order.
            Case "besselj"
                If n = 2 Then
                    TwoParamFun(arry(0), arry(1), ModuleFun2.APIFunType_E.BesselJ_E)
                Else
                    DispContant("BesselJ只接受2个参数", False)
                End If
            Case "bessely"
                If n = 2 Then
                    TwoParamFun(arry(0), arry(1), ModuleFun2.APIFunType_E.BesselY_E)
                Else
                    DispContant("BesselY只接受2个参数", False)
                End If
            Case "besseli"
                If n = 2 Then
                    TwoParamFun(arry(0), arry(1), ModuleFun2.APIFunType_E.BesselI_E)
                Else
                    DispContant("BesselI只接受2个参数", False)
                End If
            Case "besselk"
                If n = 2 Then
                    TwoParamFun(arry(0), arry(1), ModuleFun2.APIFunType_E.BesselK_E)
                Else
                    DispContant("BesselK只接受2个参数", False)
                End If
            ' The distributions reuse Beta but rotate the arguments. The first user value is
            ' passed third and the next two first and second, so inputs x, p, q become Beta(p, q,
            ' x, Names(0), 9).
            Case "betadistribution"
                If n = 3 Then
                    Beta(arry(1), arry(2), arry(0), Names(0), 9)
                Else
                    DispContant("BetaDistribution只接受3个参数", False)
                End If
            ' Uses the same rotation as betadistribution, with mode 10 in place of 9.
            Case "binomialdistribution"
                If n = 3 Then
                    Beta(arry(1), arry(2), arry(0), Names(0), 10)
                Else
                    DispContant("BinomialDistribution只接受3个参数", False)
                End If
            ' The single-argument special functions go through MathCalculate, with the enum member
            ' naming the function.
            Case "barnesg"
                If n = 1 Then
                    MathCalculate(arry(0), ModuleFun2.APIFunType_E.BarnesG_E)
                Else
                    DispContant("BarnesG只接受1个参数.", False)
                End If
            Case "bernoullinumber"
                If n = 1 Then
                    MathCalculate(arry(0), ModuleFun2.APIFunType_E.BernoulliNumber_E)
                Else
                    DispContant("BernoulliNumber函数只接受1个参数", False)
                End If
            ' An unknown non-"bg" name only flags IsRun, and nothing else runs.
            Case Else
                IsRun = True
        End Select
    End Sub

End Class
