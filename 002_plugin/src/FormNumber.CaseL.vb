' Dispatches calculator commands whose names begin with "l" to their handlers, choosing each
' handler by the command word and by n, the number of arguments supplied. Optional trailing
' arguments are padded with fixed defaults before the handler is called. A wrong argument count
' produces a message through DispContant instead of a call. A name that matches no case sets IsRun
' to True, so the caller can tell the command was not handled here. MatrixLength backs the
' "length" command by looking up a stored matrix variable.
Imports TalteVio

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

#Region "运行函数 Case_l"
    ''' <summary>
    ''' Reads arry(0) through arry(n - 1), so arry must hold at least n elements. IsRun is written
    ''' only in the Case Else branch, so for any recognised name its incoming value is left
    ''' unchanged.
    ''' </summary>
    Private Sub Case_l(ByRef comment As String, ByRef arry() As String, ByRef n As Integer,
                       ByRef IsRun As Boolean, ByRef e As System.Windows.Forms.KeyEventArgs)

        ' All case labels are lower-case, so comment is expected to arrive already in lower-case
        ' form.
        Select Case comment
            Case "lineprog" '运行警察抓小偷 , BL:Long编码需要增加的支持 , 2023-12-01 ok
                ' A missing fourth argument defaults to "0" and a missing fifth to "inf", and the
                ' last three parameters are fixed at "", "" and 0. For example, n = 3 produces
                ' LineProg(a, b, c, "0", "inf", "", "", 0).
                Select Case n
                    Case 3
                        LineProg(arry(0), arry(1), arry(2), "0", "inf", "", "", 0)
                    Case 4
                        LineProg(arry(0), arry(1), arry(2), arry(3), "inf", "", "", 0)
                    Case 5
                        LineProg(arry(0), arry(1), arry(2), arry(3), arry(4), "", "", 0)
                    Case Else
                        DispContant("LineProg只接收3-5个参数", False)
                End Select
            Case "lineprogbyopt" '运行警察抓小偷 , BL:Long编码需要增加的支持
                ' Every missing argument up to the ninth becomes an empty string. For example, n =
                ' 4 passes arry(0) to arry(3) followed by five "" values.
                Select Case n
                    Case 3
                        LineProgByOpt(arry(0), arry(1), arry(2), "", "", "", "", "", "")
                    Case 4
                        LineProgByOpt(arry(0), arry(1), arry(2), arry(3), "", "", "", "", "")
                    Case 5
                        LineProgByOpt(arry(0), arry(1), arry(2), arry(3), arry(4), "", "", "", "")
                    Case 6
                        LineProgByOpt(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "", "", "")
                    Case 7
                        LineProgByOpt(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "", "")
                    Case 8
                        LineProgByOpt(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), "")
                    Case 9
                        LineProgByOpt(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8))
                    Case Else
                        DispContant("LineProgByOpt只接收3-9个参数", False)
                End Select
                Exit Sub

            Case "lineprog01backpack" '二维背包问题（选择出N个物品，硬币数限定，画面积和纸币数确定，使得重量最少），这是线性规划动态规划 , 2023-07-01 , add
                ' Exactly three arguments are required, with no defaults.
                If n = 3 Then
                    LineProg01Backpack(arry(0), arry(1), arry(2))
                Else
                    DispContant("LineProg01Backpack只接收3个参数", False)
                End If
                Exit Sub
            Case "lineprogtsp"
                ' Accepts one to three arguments. The absent ones become "", and the last
                ' parameter is always 0.
                If n = 1 Then
                    LinProgTSPbyGreedy(arry(0), "", "", 0)
                ElseIf n = 2 Then
                    LinProgTSPbyGreedy(arry(0), arry(1), "", 0)
                ElseIf n = 3 Then
                    LinProgTSPbyGreedy(arry(0), arry(1), arry(2), 0)
                Else
                    DispContant("LineProgTSP只接收1-3个参数", False)
                End If
                Exit Sub
            Case "lineprogsp"
                If n = 3 Then
                    LinProgSP(arry(0), arry(1), arry(2))
                Else
                    DispContant("LineProgSP只接收3个参数", False)
                End If
                Exit Sub
            Case "lineprogsp2"
                If n = 3 Then
                    LinProgSP2(arry(0), arry(1), arry(2))
                Else
                    DispContant("LineProgSP2只接收3个参数", False)
                End If
                Exit Sub
            ' "ln" and "log" are aliases for the same Log_E calculation. The error text echoes
            ' whichever name was typed.
            Case "ln", "log"
                Select Case n
                    Case 1
                        MathCalculate(arry(0), APIFunType_E.Log_E)
                    Case Else
                        DispContant(comment + "只接受1个参数.", False)
                End Select
                Exit Sub
            Case "logm"
                If n = 1 Then
                    ' Routed through OneVarFun1 with a numeric selector rather than through
                    ' MathCalculate.
                    OneVarFun1(arry(0), 34)
                Else
                    DispContant("LogM只接受1个参数.", False)
                End If
                Exit Sub
            Case "logsign"
                Select Case n
                    Case 1
                        MathCalculate(arry(0), APIFunType_E.LogSign_E)
                    Case Else
                        DispContant(comment + "只接受1个参数.", False)
                End Select
                Exit Sub
            ' "log10" and "lg" are aliases for the same Lg_E calculation.
            Case "log10", "lg"
                Select Case n
                    Case 1
                        MathCalculate(arry(0), APIFunType_E.Lg_E)
                    Case Else
                        DispContant(comment + "只接受1个参数.", False)
                End Select
                Exit Sub
            Case "logintegral"
                Select Case n
                    Case 1
                        MathCalculate(arry(0), APIFunType_E.LogIntegral_E)
                    Case Else
                        DispContant("LogIntegral只接受1个参数.", False)
                End Select
                Exit Sub
            Case "lineprogint" '线性整数规划和线性0-1规划（线性整数可转化为线性0-1）,问题固定为求最小值 , BL:Long编码不支持 , 2023-08-19 , V10.0.0.0 , Imp
                ' Uses the same LineProg routine as "lineprog", but the sixth argument defaults to
                ' "1", the seventh to "-inf" and the final parameter is 1 instead of 0. Three to
                ' seven arguments are accepted. For example, n = 5 adds "1" and "-inf".
                Select Case n
                    Case 3
                        LineProg(arry(0), arry(1), arry(2), "0", "inf", "1", "-inf", 1)
                    Case 4
                        LineProg(arry(0), arry(1), arry(2), arry(3), "inf", "1", "-inf", 1)
                    Case 5
                        LineProg(arry(0), arry(1), arry(2), arry(3), arry(4), "1", "-inf", 1)
                    Case 6
                        LineProg(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "-inf", 1)
                    Case 7
                        LineProg(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), 1)
                    Case Else
                        DispContant("LineProgInt只接收3-5个参数", False)
                End Select
                Exit Sub
            Case "lnbarnesg"
                If n = 1 Then
                    MathCalculate(arry(0), APIFunType_E.LnBarnesG_E)
                Else
                    DispContant("LnBarnesG只接受1个参数.", False)
                End If
                Exit Sub

            Case "lineprogassign"
                If n = 1 Then
                    LinProgAssign(arry(0))
                Else
                    DispContant("LineProgAssign只接收1个参数", False)
                End If
                Exit Sub
            Case "lineprog01"
                ' Only counts 1, 3 and 5 are accepted, and the missing trailing arguments become
                ' "". Counts 2 and 4 fall through to the error message.
                Select Case n
                    Case 1
                        LinProg01ByExhaust(arry(0), "", "", "", "")
                    Case 3
                        LinProg01ByExhaust(arry(0), arry(1), arry(2), "", "")
                    Case 5
                        LinProg01ByExhaust(arry(0), arry(1), arry(2), arry(3), arry(4))
                    Case Else
                        DispContant("LineProg01只接收3个参数", False)
                End Select
                Exit Sub
            ' Requires exactly two arguments, both passed unchanged to linreg.
            Case "linereg"
                If n = 2 Then
                    linreg(arry(0), arry(1))
                Else
                    DispContant("LineReg只接收2个参数.", False)
                End If
                Exit Sub
            Case "linefit2"
                If n = 3 Then
                    LineFit2(arry(0), arry(1), arry(2))
                Else
                    DispContant("LineFit2函数只接受3个参数", False)
                End If
                Exit Sub
            Case "lngamma"
                Select Case n
                    Case 1
                        MathCalculate(arry(0), APIFunType_E.LnGamma_E)
                    Case Else
                        DispContant("LnGamma函数只接受1个参数", False)
                End Select
                Exit Sub
            Case "lnerfi"
                If n = 1 Then
                    OneParamFun(arry(0), APIFunType_E.LnErfi_E)
                Else
                    DispContant("LnErfi函数只接受1个参数", False)
                End If
                Exit Sub
            Case "laplaciandistribution"
                Select Case n
                    Case 3
                        ' The arguments are reordered before the call. arry(1) and arry(2) go
                        ' first and arry(0) goes third, followed by Names(0) and the selector 3.
                        Beta(arry(1), arry(2), arry(0), Names(0), 3)
                    Case Else
                        DispContant("LaplacianDistribution只接受3个参数", False)
                End Select
                Exit Sub
            Case "lehmer"
                Select Case n
                    Case 1
                        ' Served by Eye with an empty second argument and selector 4.
                        Eye(arry(0), "", 4)
                    Case Else
                        DispContant("Lehmer只接受1个参数", False)
                End Select
                Exit Sub
            Case "linespace"
                ' Both 3 and 4 arguments are accepted, and the whole array is handed over so that
                ' LineSpace reads its own count.
                If n = 3 Or n = 4 Then
                    LineSpace(arry) '2023-08-24 , BUG
                Else
                    DispContant("LineSpace只接受3-4个参数", False)
                End If
                Exit Sub
            Case "lendingrate"
                Select Case n
                    Case 2
                        ' Requires exactly two arguments, passed in the order given.
                        LendingRate(arry(0), arry(1))
                    Case Else
                        DispContant("LendingRate只接受2个参数", False)
                End Select
                Exit Sub
            Case "lendingmoney1"
                If n = 3 Then
                    ' "lendingmoney1" and "lendingmoney2" share LendingLoan and differ only in
                    ' this Boolean: True here, False below.
                    LendingLoan(arry(0), arry(1), arry(2), True)
                Else
                    DispContant("LendingMoney1只接受3个参数", False)
                End If
                Exit Sub
            Case "lendingmoney2"
                If n = 3 Then
                    ' Same three arguments as "lendingmoney1", with the flag set to False.
                    LendingLoan(arry(0), arry(1), arry(2), False)
                Else
                    DispContant("LendingMoney2只接受3个参数", False)
                End If
                Exit Sub
            Case "ldlt"
                If n = 1 Then
                    ' Requires exactly one argument, passed straight to LDLT.
                    LDLT(arry(0))
                Else
                    DispContant("LDLT函数只接收1个参数", False)
                End If
                Exit Sub
            Case "lambertw"
                If n = 1 Then
                    MathCalculate(arry(0), APIFunType_E.LambertW_E)
                Else
                    DispContant("LambertW只接收1个参数", False)
                End If
                Exit Sub
            Case "length"
                ' Requires exactly one argument, which is the name of a stored matrix variable.
                If n = 1 Then
                    MatrixLength(arry(0))
                Else
                    DispContant("Length只接收1个参数", False)
                End If
                Exit Sub

            Case Else

                ' Marks the command as not handled in this dispatcher.
                IsRun = True

        End Select
    End Sub
#End Region

#Region "BL:Long编码不支持  ,Length"
    ''' <summary>
    ''' Looks up the variable named v with GetMatrixFromVar(v, 0, A). Only when that call returns
    ''' True does it display A.K1.Length through ShowMatrix with 0. If the lookup fails, nothing is
    ''' shown here.
    ''' </summary>
    Private Sub MatrixLength(v As String)
        ' A starts as Nothing and is read only after a successful lookup, so a failed lookup never
        ' reaches the K1 access.
        Dim A As Matrix = Nothing
        If GetMatrixFromVar(v, 0, A) = True Then '还能从变量表中取数，就是简单  ，  2023-07-15 , V10.0.0.7 ,  , bug
            ' The displayed value is the element count of A's K1 array, not a norm or magnitude
            ' computed from the entries.
            ShowMatrix(A.K1.Length, 0)
        End If
    End Sub
#End Region

End Class
