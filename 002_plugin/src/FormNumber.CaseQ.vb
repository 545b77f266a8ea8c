' Routes a command name and its already-split argument strings to the numeric routine on this form
' that handles it, for the quaternion, quadratic, quadratic-programming and rock-pressure
' commands. Most branches first check the argument count n against the range that command accepts,
' then call the worker with the leading items of arry, filling any unused trailing slots with
' empty strings or fixed default strings. A count outside the range shows a message through
' DispContant, with 0 as its second argument, and calls nothing else. Case_q reports an
' unrecognised name by setting IsRun to True, while Case_Rock leaves IsRun untouched.
Partial Public Class FormNumber
    Inherits Form

    ''' <summary>
    ''' Precondition: arry must hold at least n items, because each branch reads arry(0) through
    ''' arry(n-1) directly and a shorter array raises IndexOutOfRangeException. IsRun is only ever
    ''' set to True, in the Case Else branch, so a matched name leaves the caller's value as it was.
    ''' Each Case label is a lowercase literal.
    ''' </summary>
    Private Sub Case_q(ByRef comment As String, ByRef arry() As String, ByRef n As Integer, ByRef IsRun As Boolean, ByRef e As KeyEventArgs)
        Select Case comment
            Case "quaternionadd"
                If n = 2 Then
                    ' Binary quaternion operations pass both operands as raw strings, together
                    ' with Names(0) and a TalentEnum value that selects the operation, so a single
                    ' QuaternionsRun entry point serves every quaternion command in this method.
                    QuaternionsRun(arry(0), arry(1), Names(0), TalentEnum.QuaternionsAdd)
                Else
                    DispContant("QuaternionAdd只接收2个参数", 0)
                End If
            Case "quadratic"
                If n = 1 Then
                    ' The single expression goes to OneVarFun1 together with the fixed integer 3,
                    ' and that constant is the only thing this branch adds to the user's input.
                    OneVarFun1(arry(0), 3)
                Else
                    DispContant("Quadratic只接收1个参数", 0)
                End If
            Case "quadprog"
                ' Optional arguments are filled positionally. With n = 3, for example, QuadProg
                ' receives arry(0), arry(1) and arry(2) followed by three empty strings, so an
                ' empty string in any slot means the user left that argument out.
                Select Case n
                    Case 1
                        QuadProg(arry(0), "", "", "", "", "")
                    Case 2
                        QuadProg(arry(0), arry(1), "", "", "", "")
                    Case 3
                        QuadProg(arry(0), arry(1), arry(2), "", "", "")
                    Case 4
                        QuadProg(arry(0), arry(1), arry(2), arry(3), "", "")
                    Case 5
                        QuadProg(arry(0), arry(1), arry(2), arry(3), arry(4), "")
                    Case 6
                        QuadProg(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5))
                    Case Else
                        DispContant("QuadProg只接收1-6个参数", 0)
                End Select
            Case "quadprog01uqp"
                Select Case n
                    Case 1
                        ' This command is served by LinProg01_UQP rather than a QuadProg routine.
                        ' Up to three arguments are accepted, and missing trailing ones are passed
                        ' as empty strings.
                        LinProg01_UQP(arry(0), "", "")
                    Case 2
                        LinProg01_UQP(arry(0), arry(1), "")
                    Case 3
                        LinProg01_UQP(arry(0), arry(1), arry(2))
                    Case Else
                        DispContant("QuadProg01UQP只接收1-3个参数", 0)
                End Select
            Case "quadprog01qp"
                Select Case n
                    ' There is no Case 1, so a single argument falls to Case Else and shows the
                    ' 2-5 message. The first two arguments are therefore mandatory for
                    ' LinProg01_DP.
                    Case 2
                        LinProg01_DP(arry(0), arry(1), "", "", "")
                    Case 3
                        LinProg01_DP(arry(0), arry(1), arry(2), "", "")
                    Case 4
                        LinProg01_DP(arry(0), arry(1), arry(2), arry(3), "")
                    Case 5
                        LinProg01_DP(arry(0), arry(1), arry(2), arry(3), arry(4))
                    Case Else
                        DispContant("QuadProg01QP只接收2-5个参数", 0)
                End Select
            Case "quadprognlp"
                ' Same padding scheme as quadprog but with fourteen slots. For n = 5 the call gets
                ' arry(0) to arry(4) followed by nine empty strings, and for n = 14 every slot
                ' comes from arry.
                Select Case n
                    Case 1
                        QuadProgNLP(arry(0), "", "", "", "", "", "", "", "", "", "", "", "", "")
                    Case 2
                        QuadProgNLP(arry(0), arry(1), "", "", "", "", "", "", "", "", "", "", "", "")
                    Case 3
                        QuadProgNLP(arry(0), arry(1), arry(2), "", "", "", "", "", "", "", "", "", "", "")
                    Case 4
                        QuadProgNLP(arry(0), arry(1), arry(2), arry(3), "", "", "", "", "", "", "", "", "", "")
                    Case 5
                        QuadProgNLP(arry(0), arry(1), arry(2), arry(3), arry(4), "", "", "", "", "", "", "", "", "")
                    Case 6
                        QuadProgNLP(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "", "", "", "", "", "", "", "")
                    Case 7
                        QuadProgNLP(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "", "", "", "", "", "", "")
                    Case 8
                        QuadProgNLP(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), "", "", "", "", "", "")
                    Case 9
                        QuadProgNLP(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), "", "", "", "", "")
                    Case 10
                        QuadProgNLP(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), "", "", "", "")
                    Case 11
                        QuadProgNLP(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), "", "", "")
                    Case 12
                        QuadProgNLP(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), "", "")
                    Case 13
                        QuadProgNLP(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), "")
                    Case 14
                        QuadProgNLP(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), arry(13))
                    Case Else
                        ' Reached for n = 0 or n above 14, so QuadProgNLP is never called with an
                        ' empty first argument taken from arry.
                        DispContant("QuadProgNLP只接收1-14个参数", 0)
                End Select
            Case "quaternionasin"
                If n = 1 Then
                    ' Unary quaternion operations still fill the second operand slot of
                    ' QuaternionsRun, using the literal string "1" because there is no second user
                    ' argument.
                    QuaternionsRun(arry(0), "1", Names(0), TalentEnum.QuaternionsAsin)
                Else
                    DispContant("QuaternionAsin只接收1个参数", 0)
                End If
            Case "quaternionacos"
                If n = 1 Then
                    QuaternionsRun(arry(0), "1", Names(0), TalentEnum.QuaternionsAcos)
                Else
                    DispContant("QuaternionAcos只接收1个参数", 0)
                End If
            Case "quaternionatan"
                If n = 1 Then
                    QuaternionsRun(arry(0), "1", Names(0), TalentEnum.QuaternionsAtan)
                Else
                    DispContant("QuaternionAatn只接收1个参数", 0)
                End If
            Case "quaternionacot"
                If n = 1 Then
                    DispContant("抱歉目前本函数还不能使用", 0)
                Else
                    DispContant("QuaternionAcot只接收1个参数", 0)
                End If
            Case "quaternioninv"
                If n = 1 Then
                    QuaternionsRun(arry(0), "1", Names(0), TalentEnum.QuaternionsInv)
                Else
                    DispContant("QuaternionInv只接收1个参数", 0)
                End If
            Case "quaternionsub"
                If n = 2 Then
                    QuaternionsRun(arry(0), arry(1), Names(0), TalentEnum.QuaternionsSub)
                Else
                    DispContant("QuaternionSub只接收2个参数", 0)
                End If
            Case "quaternionmul"
                If n = 2 Then
                    QuaternionsRun(arry(0), arry(1), Names(0), TalentEnum.QuaternionsMul)
                Else
                    DispContant("QuaternionMul只接收2个参数", 0)
                End If
            Case "quaterniondiv"
                If n = 2 Then
                    QuaternionsRun(arry(0), arry(1), Names(0), TalentEnum.QuaternionsDiv)
                Else
                    DispContant("QuaternionDiv只接收2个参数", 0)
                End If
            Case "quaterniondiv2"
                If n = 2 Then
                    ' quaterniondiv and quaterniondiv2 take the same two operands and differ only
                    ' in the TalentEnum value handed to QuaternionsRun.
                    QuaternionsRun(arry(0), arry(1), Names(0), TalentEnum.QuaternionsDiv2)
                Else
                    DispContant("QuaternionDiv2只接收2个参数", 0)
                End If
            Case "quaterniondotproduct"
                If n = 2 Then
                    QuaternionsRun(arry(0), arry(1), Names(0), TalentEnum.QuaternionDotProduct)
                Else
                    DispContant("QuaternionDotProduct只接收2个参数", 0)
                End If
            Case "quaternionouterproduct"
                If n = 2 Then
                    QuaternionsRun(arry(0), arry(1), Names(0), TalentEnum.QuaternionOuterProduct)
                Else
                    DispContant("QuaternionOuterProduct只接收2个参数", 0)
                End If
            Case "quaternionevenproduct"
                If n = 2 Then
                    QuaternionsRun(arry(0), arry(1), Names(0), TalentEnum.QuaternionEvenProduct)
                Else
                    DispContant("QuaternionEvenProduct只接收2个参数", 0)
                End If
            Case "quaternioncrossproduct"
                If n = 2 Then
                    ' The enum member name is used exactly as it is declared on TalentEnum, so
                    ' renaming it means updating this reference as well.
                    QuaternionsRun(arry(0), arry(1), Names(0), TalentEnum.QuaternionCrossPrdoduct)
                Else
                    DispContant("QuaternionCrossProduct只接收2个参数", 0)
                End If
            Case "quaternionconj"
                If n = 1 Then
                    QuaternionsRun(arry(0), "1", Names(0), TalentEnum.QuaternionsConj)
                Else
                    DispContant("QuaternionConj只接收1个参数", 0)
                End If
            Case "quaternionabs"
                If n = 1 Then
                    QuaternionsRun(arry(0), "1", Names(0), TalentEnum.QuaternionsAbs)
                Else
                    DispContant("QuaternionAbs只接收1个参数", 0)
                End If
            Case "quaternionsign"
                If n = 1 Then
                    QuaternionsRun(arry(0), "1", Names(0), TalentEnum.QuaternionsSign)
                Else
                    DispContant("QuaternionSign只接收1个参数", 0)
                End If
            Case "quaternionarg"
                If n = 1 Then
                    QuaternionsRun(arry(0), "1", Names(0), TalentEnum.QuaternionsArg)
                Else
                    DispContant("QuaternionArg只接收1个参数", 0)
                End If
            Case "quaternionexp"
                If n = 1 Then
                    QuaternionsRun(arry(0), "1", Names(0), TalentEnum.QuaternionsExp)
                Else
                    DispContant("QuaternionExp只接收1个参数", 0)
                End If
            Case "quaternionlog"
                If n = 1 Then
                    QuaternionsRun(arry(0), "1", Names(0), TalentEnum.QuaternionsLog)
                Else
                    DispContant("QuaternionLog只接收1个参数", 0)
                End If
            Case "quaternionpow"
                If n = 2 Then
                    QuaternionsRun(arry(0), arry(1), Names(0), TalentEnum.QuaternionsPow)
                Else
                    DispContant("QuaternionPow只接收2个参数", 0)
                End If
            Case "quaternionsqrt"
                If n = 1 Then
                    QuaternionsRun(arry(0), "1", Names(0), TalentEnum.QuaternionsSqrt)
                Else
                    DispContant("QuaternionSqrt只接收1个参数", 0)
                End If
            Case "quaternionsin"
                If n = 1 Then
                    QuaternionsRun(arry(0), "1", Names(0), TalentEnum.QuaternionsSin)
                Else
                    DispContant("QuaternionSin只接收1个参数", 0)
                End If
            Case "quaternioncos"
                If n = 1 Then
                    QuaternionsRun(arry(0), "1", Names(0), TalentEnum.QuaternionsCos)
                Else
                    DispContant("QuaternionCos只接收1个参数", 0)
                End If
            Case "quaterniontan"
                If n = 1 Then
                    QuaternionsRun(arry(0), "1", Names(0), TalentEnum.QuaternionsTan)
                Else
                    DispContant("QuaternionTan只接收1个参数", 0)
                End If
            Case "quaterniontan2"
                If n = 1 Then
                    ' Each numbered variant (tan2, cot2, tanh2, coth2) has its own branch and enum
                    ' value but passes the same single operand and "1" placeholder as its base
                    ' form.
                    QuaternionsRun(arry(0), "1", Names(0), TalentEnum.QuaternionsTan2)
                Else
                    DispContant("QuaternionTan2只接收1个参数", 0)
                End If
            Case "quaternioncot"
                If n = 1 Then
                    QuaternionsRun(arry(0), "1", Names(0), TalentEnum.QuaternionsCot)
                Else
                    DispContant("QuaternionCot只接收1个参数", 0)
                End If
            Case "quaternioncot2"
                If n = 1 Then
                    QuaternionsRun(arry(0), "1", Names(0), TalentEnum.QuaternionsCot2)
                Else
                    DispContant("QuaternionCot2只接收1个参数", 0)
                End If
            Case "quaternionsinh"
                If n = 1 Then
                    QuaternionsRun(arry(0), "1", Names(0), TalentEnum.QuaternionsSinh)
                Else
                    DispContant("QuaternionSinh只接收1个参数", 0)
                End If
            Case "quaternioncosh"
                If n = 1 Then
                    QuaternionsRun(arry(0), "1", Names(0), TalentEnum.QuaternionsCosh)
                Else
                    DispContant("QuaternionCosh只接收1个参数", 0)
                End If
            Case "quaterniontanh"
                If n = 1 Then
                    QuaternionsRun(arry(0), "1", Names(0), TalentEnum.QuaternionsTanh)
                Else
                    DispContant("QuaternionTanh只接收1个参数", 0)
                End If
            Case "quaterniontanh2"
                If n = 1 Then
                    QuaternionsRun(arry(0), "1", Names(0), TalentEnum.QuaternionsTanh2)
                Else
                    DispContant("QuaternionTanh2只接收1个参数", 0)
                End If
            Case "quaternioncoth"
                If n = 1 Then
                    QuaternionsRun(arry(0), "1", Names(0), TalentEnum.QuaternionsCoth)
                Else
                    DispContant("QuaternionCoth只接收1个参数", 0)
                End If
            Case "quaternioncoth2"
                If n = 1 Then
                    QuaternionsRun(arry(0), "1", Names(0), TalentEnum.QuaternionsCoth2)
                Else
                    DispContant("QuaternionCoth2只接收1个参数", 0)
                End If
            Case "quaternionasinh"
                If n = 1 Then
                    QuaternionsRun(arry(0), "1", Names(0), TalentEnum.QuaternionsAsinh)
                Else
                    DispContant("QuaternionAsinh只接收1个参数", 0)
                End If
            Case "quaternionacosh"
                If n = 1 Then
                    QuaternionsRun(arry(0), "1", Names(0), TalentEnum.QuaternionsAcosh)
                Else
                    DispContant("QuaternionAcosh只接收1个参数", 0)
                End If
            Case "quaternionatanh"
                If n = 1 Then
                    QuaternionsRun(arry(0), "1", Names(0), TalentEnum.QuaternionsAtanh)
                Else
                    DispContant("QuaternionAtanh只接收1个参数", 0)
                End If
            Case "quaternionacoth"
                If n = 1 Then
                    QuaternionsRun(arry(0), "1", Names(0), TalentEnum.QuaternionsAcoth)
                Else
                    DispContant("QuaternionAcoth只接收1个参数", 0)
                End If
            ' Any name not listed above lands here. The only effect is setting IsRun to True, so a
            ' new q-command must get its own Case, or it will be reported as unhandled.
            Case Else
                IsRun = True
        End Select
    End Sub

    ''' <summary>
    ''' Same dispatch pattern as Case_q for the rock commands. There is no Case Else here, though,
    ''' so an unknown name does nothing and IsRun keeps whatever value the caller passed in.
    ''' </summary>
    Private Sub Case_Rock(ByRef comment As String, ByRef arry() As String, ByRef n As Integer, ByRef context As String, ByRef IsRun As Boolean, ByRef e As KeyEventArgs)
        Select Case comment
            Case "rockaxissymhb"
                ' The range check uses the non-short-circuit Or, so both comparisons are
                ' evaluated. That is harmless here because they only read n. For example, n = 3 or
                ' n = 18 shows the message and returns before RockAxisSymHB runs.
                If n < 4 Or n > 17 Then
                    DispContant("函数RockAxisSymHB只接收4-17个参数", 0)
                    Exit Sub
                End If
                ' The whole arry is passed rather than individual items, and n is not passed
                ' along, so the count checked above is not handed to the callee.
                RockAxisSymHB(arry)
            Case "rockaxissymhbr"
                ' The accepted range 2-15 is the RockAxisSymHB range 4-17 shifted down by two, and
                ' the branch has the same check-then-exit shape.
                If n < 2 Or n > 15 Then
                    DispContant("函数RockAxisSymHBr只接收2-15个参数", 0)
                    Exit Sub
                End If
                RockAxisSymHBr(arry)
            Case "rockpressuregfun"
                ' Only exactly 2 or exactly 4 arguments are accepted. A count of 3 falls to Case
                ' Else rather than being padded.
                Select Case n
                    Case 2
                        ' With two arguments the third and fourth slots get the fixed strings "1"
                        ' and "0". So "rockpressuregfun a,b" behaves like passing a, b, 1, 0
                        ' explicitly.
                        RockPressureGFun(arry(0), arry(1), "1", "0")
                    Case 4
                        RockPressureGFun(arry(0), arry(1), arry(2), arry(3))
                    Case Else
                        ' This branch ends the Select without Exit Sub. That has the same effect
                        ' as the early exits above, because nothing follows the Select in this
                        ' method.
                        DispContant("函数RockPressureGFun只接收2或4个参数", 0)
                End Select
        End Select
    End Sub

End Class
