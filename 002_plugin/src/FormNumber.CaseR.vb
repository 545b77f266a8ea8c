' Routes one parsed function call to the handler that implements it. The inputs are the name in
' comment, the argument strings in arry and their count n. Handlers are picked first by name
' prefix: rock goes to Case_Rock, rand to the random generators, run to code and command
' execution, and every other name to one flat exact-match list. Most cases check n, then fill
' omitted trailing arguments with literal default strings before calling the handler; a count out
' of range is reported through DispContant instead. A name that matches no case sets the ByRef
' IsRun flag, and runcode and runfile also change the ByRef n and e.
Imports System.IO.Ports
Imports System.IO
Imports System.Text
Imports TalteVio

Partial Public Class FormNumber
    Inherits Form

    '处理以rand运行的函数 
    Private Sub Case_r(ByRef comment As String, ByRef arry() As String, ByRef n As Integer, ByRef context As String, ByRef IsRun As Boolean, ByRef e As KeyEventArgs)
        ' Prefixes are tested in the order rock, rand, run. Inside each branch the name must match
        ' a case exactly, so a name such as "randx" passes the prefix test but still ends in Case
        ' Else.
        If comment.StartsWith("rock") Then '处理摇号
            Case_Rock(comment, arry, n, context, IsRun, e)
        ElseIf comment.StartsWith("rand") Then
            ' Only these exact names are handled; any other name beginning with rand reaches Case
            ' Else and sets IsRun.
            Select Case comment
                Case "rand" '随机数 1-3个
                    ' Each case reads only arry(0) to arry(n-1), so arry must hold at least n
                    ' entries. Omitted arguments become literal strings: rand(x) calls Rand(x,
                    ' "4", ""), and rand(x,y) calls Rand(x, y, "").
                    Select Case n
                        Case 1
                            Rand(arry(0), "4", "")
                        Case 2
                            Rand(arry(0), arry(1), "")
                        Case 3
                            Rand(arry(0), arry(1), arry(2))
                        Case Else
                            DispContant("Rand函数只接受1-3个参数", False)
                    End Select
                Case "randcauchy" '2-3个参数
                    ' The five distribution names below share one pattern. A count outside 2-3 is
                    ' reported; otherwise the whole arry goes to RandFun, and the APIFunType_E
                    ' value picks the distribution.
                    If n < 2 Or n > 3 Then
                        DispContant("RandCauchy函数只接受2-3个参数", False)
                    Else
                        RandFun(arry, APIFunType_E.RandCauchy_E)
                    End If
                Case "randuniform" '2-3个参数
                    If n < 2 Or n > 3 Then
                        DispContant("RandUniform函数只接受2-3个参数", False)
                    Else
                        RandFun(arry, APIFunType_E.RandUniform_E)
                    End If
                Case "randnorm" '2-3个参数
                    If n < 2 Or n > 3 Then
                        DispContant("RandNorm函数只接受2-3个参数", False)
                    Else
                        RandFun(arry, APIFunType_E.RandNorm_E)
                    End If
                Case "randlognorm" '2-3个参数
                    If n < 2 Or n > 3 Then
                        DispContant("RandLogNorm函数只接受2-3个参数", False)
                    Else
                        RandFun(arry, APIFunType_E.RandLogNorm_E)
                    End If
                Case "randgamma" '2-3个参数
                    If n < 2 Or n > 3 Then
                        DispContant("RandGamma函数只接受2-3个参数", False)
                    Else
                        RandFun(arry, APIFunType_E.RandGamma_E)
                    End If
                Case "randsum" '2-4个参数
                    ' With two arguments, the last two parameters default to "0" and "100". With
                    ' three, the third argument fills the fourth parameter and the third stays
                    ' "0".
                    Select Case n
                        Case 2
                            RandSum(arry(0), arry(1), "0", "100")
                        Case 3
                            RandSum(arry(0), arry(1), "0", arry(2))
                        Case 4
                            ' The last two user arguments swap places, so randsum(a,b,c,d) calls
                            ' RandSum(a,b,d,c).
                            RandSum(arry(0), arry(1), arry(3), arry(2))
                        Case Else
                            DispContant("RandSum只接受2-4个参数.", False)
                    End Select
                Case "randsym" 'randsym(randnum1,step,randnum2)//0-3个参数
                    ' With two arguments the second fills the third parameter and the middle one
                    ' is empty. With three, the second and third swap, so randsym(a,b,c) calls
                    ' RandSym(a,c,b). Any other count, including zero, is reported.
                    Select Case n
                        Case 1
                            RandSym(arry(0), "", "")
                        Case 2
                            RandSym(arry(0), "", arry(1))
                        Case 3
                            RandSym(arry(0), arry(2), arry(1))
                        Case Else
                            DispContant("RandSym只接受0-3个参数.", False)
                    End Select
                Case "randlcg" '产生线性同余随机数randlcg(x,times,seed,k,c,m,[title])
                    ' Arguments fill RandNumber's parameters by position, not in the order typed.
                    ' arry(3) fills the first, arry(5) the second, arry(4) the third, arry(6) the
                    ' fourth, arry(1) the fifth, arry(2) the sixth and arry(0) the seventh. Each
                    ' extra argument replaces one default string, so randlcg(x,5) changes only the
                    ' fifth parameter, from "0" to "5".
                    Select Case n
                        Case 1
                            ' The trailing 1 and Names(0) are fixed for every randlcg form;
                            ' randhalton calls the same RandNumber with 2 in that last position.
                            RandNumber("16807", "0", "2147483647", "-1234507", "0", "100", arry(0), Names(0), 1) 'randlcg(x)
                        Case 2
                            RandNumber("16807", "0", "2147483647", "-1234507", arry(1), "100", arry(0), Names(0), 1) 'randlcg(x,times)
                        Case 3
                            RandNumber("16807", "0", "2147483647", "-1234507", arry(1), arry(2), arry(0), Names(0), 1)
                        Case 4
                            RandNumber(arry(3), "0", "2147483647", "-1234507", arry(1), arry(2), arry(0), Names(0), 1)
                        Case 5
                            RandNumber(arry(3), "0", arry(4), "-1234507", arry(1), arry(2), arry(0), Names(0), 1)
                        Case 6
                            RandNumber(arry(3), arry(5), arry(4), "-1234507", arry(1), arry(2), arry(0), Names(0), 1)
                        Case 7
                            RandNumber(arry(3), arry(5), arry(4), arry(6), arry(1), arry(2), arry(0), Names(0), 1)
                        Case Else
                            DispContant("RandLCG函数只接受0-7个参数", False)
                    End Select
                Case "randint" '2-5个参数
                    ' randint needs x and times. min defaults to "0", max to "10" and the fifth
                    ' parameter to "", so randint(x,3) calls RandInt(x, "3", "0", "10", "").
                    Select Case n
                        Case 2
                            RandInt(arry(0), arry(1), "0", "10", "") 'randint(x,times)
                        Case 3
                            RandInt(arry(0), arry(1), arry(2), "10", "") 'randint(x,times,min)
                        Case 4
                            RandInt(arry(0), arry(1), arry(2), arry(3), "") 'randint(x,times,min,max)
                        Case 5
                            RandInt(arry(0), arry(1), arry(2), arry(3), arry(4)) 'randint(x,times,min,max,isunique)
                        Case Else
                            DispContant("RandInt函数只接受2-5个参数", False)
                    End Select
                Case "randshuff" 'randshuff(x,min,max,prob,row,col) 1,10,1,100,3,3
                    ' With two arguments the call is RandShuffle(x, "10", a, "0.5", True). A third
                    ' argument replaces "0.5", and a fourth replaces the "10" in the second slot.
                    Select Case n
                        Case 2
                            RandShuffle(arry(0), "10", arry(1), "0.5", True)
                        Case 3
                            RandShuffle(arry(0), "10", arry(1), arry(2), True)
                        Case 4
                            RandShuffle(arry(0), arry(3), arry(1), arry(2), True)
                        Case Else
                            DispContant("RandShuff函数只接受2-4个参数", False)
                    End Select
                Case "randshuffinv"
                    ' The argument mapping is identical to randshuff; only the final flag differs,
                    ' False instead of True.
                    Select Case n
                        Case 2
                            RandShuffle(arry(0), "10", arry(1), "0.5", False)
                        Case 3
                            RandShuffle(arry(0), "10", arry(1), arry(2), False)
                        Case 4
                            RandShuffle(arry(0), arry(3), arry(1), arry(2), False)
                        Case Else
                            DispContant("RandShuffInv函数只接受2-4个参数", False)
                    End Select
                Case "randchaos" 'randchaos(x,times,r,a,b,c,d,e,f,u,v,w)
                    ' Each supplied argument replaces the default at the same position, left to
                    ' right, so randchaos(x,5,0.3) keeps the last four defaults. Names(0) is
                    ' always passed last.
                    Select Case n
                        Case 1
                            Chaos(arry(0), "1", "0.4542325645646542", "0.23", "4.56", "0", "10", Names(0))
                        Case 2
                            Chaos(arry(0), arry(1), "0.4542325645646542", "0.23", "4.56", "0", "10", Names(0))
                        Case 3
                            Chaos(arry(0), arry(1), arry(2), "0.23", "4.56", "0", "10", Names(0))
                        Case 4
                            Chaos(arry(0), arry(1), arry(2), arry(3), "4.56", "0", "10", Names(0))
                        Case 5
                            Chaos(arry(0), arry(1), arry(2), arry(3), arry(4), "0", "10", Names(0))
                        Case 6
                            Chaos(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "10", Names(0))
                        Case 7
                            Chaos(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), Names(0))
                        Case Else
                            DispContant("RandChaos函数只接受1-7个参数", False)
                    End Select
                Case "randhalton" 'randhalton(x,times,base)
                    ' With two arguments, arry(1) replaces the leading "2". Every other parameter
                    ' stays fixed, and the mode value 2 separates this call from randlcg.
                    If n = 1 Then
                        RandNumber("2", "0", "2147483647", "1", "0", "100", arry(0), Names(0), 2)
                    ElseIf n = 2 Then
                        RandNumber(arry(1), "0", "2147483647", "1", "0", "100", arry(0), Names(0), 2)
                    Else
                        DispContant("RandHalton函数只接受1-2个参数", False)
                    End If
                ' This method only ever sets IsRun to True and never clears it, so a handled name
                ' leaves whatever value the caller passed in.
                Case Else
                    IsRun = True
            End Select
        ElseIf comment.StartsWith("run") Then
            Select Case comment
                Case "runcode"
                    If n = 1 Then
                        ' An empty path opens a file picker. Cancelling appends a line break to
                        ' RichTextBox_math1 and leaves without running anything.
                        If arry(0) = "" Then
                            Dim openDialog = New OpenFileDialog()
                            openDialog.Filter = "*.txt|*.txt|*.fun|*.fun|*.*|*.*"
                            If openDialog.ShowDialog() = DialogResult.OK Then
                                arry(0) = openDialog.FileName
                            Else
                                RichTextBox_math1.AppendText(vbCrLf)
                                Exit Sub
                            End If
                        End If
                        ' n is reused to hold the symbol index. Because n is ByRef, after runcode
                        ' the caller sees this index or -1 rather than the argument count. When
                        ' arry(0) names a symbol, that symbol's first stored value replaces the
                        ' argument before the file check.
                        n = GetSymIndex(arry(0))
                        If n <> -1 Then
                            arry(0) = SymValue_(n).ArryValue.Item(0)
                        End If
                        Dim isHistory = False
                        Dim tempHistory = ""
                        ' If the text is not an existing file path, it is kept as is and run
                        ' directly as program code below.
                        If My.Computer.FileSystem.FileExists(arry(0)) Then
                            Dim sPath = arry(0)
                            If sPath.ToLower().EndsWith(".fun") Then
                                ' The result of OpenRunEncryptionCode sets the path. 0 falls
                                ' through to RunProgromCode with the History save and restore
                                ' below. 1 passes the file to RunVBCode and invokes an entry point
                                ' in the returned assembly. Any other value returns without
                                ' running anything.
                                Select Case OpenRunEncryptionCode(arry(0), sPath)
                                    Case 0
                                    Case 1 'vbnet代码
                                        Dim assembly As System.Reflection.Assembly = Nothing
                                        ' assembly starts as Nothing. If it is still Nothing when
                                        ' the invocation runs, the resulting exception is caught
                                        ' and shown like any other.
                                        RunVBCode(sPath, assembly, "")
                                        Try
                                            ' The entry point is taken as the static
                                            ' RunC.Test.sk_Main, called with no arguments. Any
                                            ' exception from the lookup or the call is caught and
                                            ' its message is displayed.
                                            assembly.GetType("RunC.Test").GetMethod("sk_Main").Invoke(Nothing, Nothing)
                                        Catch ex As Exception
                                            ' Exceptions raised inside a method called through
                                            ' Invoke arrive wrapped in a
                                            ' TargetInvocationException, so the inner exception's
                                            ' message is preferred when there is one.
                                            If ex.InnerException IsNot Nothing Then
                                                DispContant(ex.InnerException.Message, False)
                                            Else
                                                DispContant(ex.Message, False)
                                            End If
                                        End Try
                                        ' Returning here skips RunProgromCode and the History
                                        ' handling for compiled code.
                                        Exit Sub
                                    Case Else
                                        Exit Sub
                                End Select
                                ' History is captured after OpenRunEncryptionCode and before
                                ' RunProgromCode, then written back after the run. Any change the
                                ' run makes to History is therefore undone for .fun files.
                                isHistory = True
                                tempHistory = History
                            Else
                                isHistory = False
                                ' Other files have their whole content read with Encoding.Default,
                                ' and that text replaces the path. History is left as the run
                                ' leaves it.
                                arry(0) = My.Computer.FileSystem.ReadAllText(sPath, Encoding.Default)
                            End If
                        End If
                        ' arry(0) is now file content, a symbol's value or the original argument
                        ' text.
                        RunProgromCode(arry(0), Nothing)
                        If isHistory Then
                            History = tempHistory
                        End If
                    Else
                        DispContant("RunCode只接受1个参数", False)
                    End If
                Case "runcommand"
                    If n = 1 Then
                        ' Omitted second and third arguments are passed as empty strings.
                        RunCommand(arry(0), "", "")
                    ElseIf n = 2 Then
                        RunCommand(arry(0), arry(1), "")
                    ElseIf n = 3 Then
                        RunCommand(arry(0), arry(1), arry(2))
                    Else
                        DispContant("RunCommand只接受1-3个参数", False)
                    End If
                Case "runfile" 'runfile(file)
                    If n = 1 Then
                        RunFile(arry(0))
                        ' Setting SuppressKeyPress keeps the triggering key from also reaching the
                        ' control; a line break is then appended. This is the only branch that
                        ' sets a property of e itself.
                        e.SuppressKeyPress = True
                        RichTextBox_math1.AppendText(vbCrLf)
                    Else
                        DispContant("RunFile只接受1个参数", False)
                    End If
                Case "runvbnetcode"
                    If n = 1 Then
                        RunVBNETCode(arry(0), Names(0))
                    Else
                        DispContant("RunVBNETCode只接受1个参数", False)
                    End If
                Case "runcomfunction"
                    ' At least two arguments are required. The full arry is passed on unchanged,
                    ' and no upper limit is checked here; runobjfunction below follows the same
                    ' rule and also receives e.
                    If n > 1 Then
                        RunCOMFunction(arry)
                    Else
                        DispContant("RunCOMFunction接受参数不能少于2个", False)
                    End If
                Case "runobjfunction"
                    If n > 1 Then
                        RunObjFunction(arry, e)
                    Else
                        DispContant("RunObjFunction函数只接受参数至少为2个", False)
                    End If
                Case Else
                    IsRun = True
            End Select
        Else
            ' This Select also receives every name that does not start with rock, rand or run, and
            ' matches them exactly.
            Select Case comment
                ' Each rounding name selects a MathCalculate mode, and every one takes exactly one
                ' argument. Note the mapping: roundup uses Ceiling_E and rounddown uses Floor_E.
                Case "rounding"
                    If n = 1 Then
                        MathCalculate(arry(0), APIFunType_E.Rounding_E)
                    Else
                        DispContant("Rounding只接受1个参数.", False)
                    End If
                Case "round" 'round
                    If n = 1 Then
                        MathCalculate(arry(0), APIFunType_E.Round_E)
                    Else
                        DispContant("Round只接受1个参数.", False)
                    End If
                Case "roundup"
                    If n = 1 Then
                        MathCalculate(arry(0), APIFunType_E.Ceiling_E)
                    Else
                        DispContant("RoundUp只接受1个参数.", False)
                    End If
                Case "rounddown"
                    If n = 1 Then
                        MathCalculate(arry(0), APIFunType_E.Floor_E)
                    Else
                        DispContant("RoundDown只接受1个参数.", False)
                    End If
                Case "roundzero"
                    If n = 1 Then
                        MathCalculate(arry(0), APIFunType_E.RoundZero_E)
                    Else
                        DispContant("RoundZero只接受1个参数.", False)
                    End If
                Case "range" 'range(num,min,max) or range(num,max)
                    ' With two arguments the lower bound defaults to "0", so range(x,9) calls
                    ' Range(x, "0", "9"). rangecount follows the same rule.
                    If n = 2 Then
                        Range(arry(0), "0", arry(1))
                    ElseIf n = 3 Then
                        Range(arry(0), arry(1), arry(2))
                    Else
                        DispContant("Range函数只接受2-3个参数", False)
                    End If
                Case "rangecount"
                    If n = 2 Then
                        RangeCount(arry(0), "0", arry(1))
                    ElseIf n = 3 Then
                        RangeCount(arry(0), arry(1), arry(2))
                    Else
                        DispContant("RangeCount函数只接受2-3个参数", False)
                    End If
                Case "replacerect"
                    ' Omitted third and fourth arguments are passed as empty strings.
                    If n = 2 Then
                        ReplaceRect(arry(0), arry(1), "", "")
                    ElseIf n = 3 Then
                        ReplaceRect(arry(0), arry(1), arry(2), "")
                    ElseIf n = 4 Then
                        ReplaceRect(arry(0), arry(1), arry(2), arry(3))
                    Else
                        DispContant("ReplaceRect函数只接受2-4个参数", False)
                    End If
                Case "replacebycondition"
                    If n = 4 Then
                        ReplaceByCondition(arry(0), arry(1), arry(2), arry(3))
                    Else
                        DispContant("ReplaceByCondition函数只接受4个参数", False)
                    End If
                Case "relativeerror"
                    If n = 2 Then
                        GetRelativeError(arry(0), arry(1))
                    Else
                        DispContant("RelativeError函数只接受2个参数", False)
                    End If
                Case "rationalmulfit"
                    Select Case n
                        Case 2
                            RationalMulFit(arry(0), arry(1), "")
                        Case 3
                            RationalMulFit(arry(0), arry(1), arry(2))
                        Case Else
                            DispContant("RationalMulFit函数只接受2-3个参数", False)
                    End Select
                Case "rationalfit"
                    Select Case n
                        Case 2
                            ' The third and fourth parameters default to "4". With three arguments
                            ' the one value fills both, so rationalfit(x,y,3) passes "3", "3". The
                            ' trailing 1 is fixed for this name.
                            ArbitraryFunction(arry(0), arry(1), "4", "4", 1)
                        Case 3
                            ArbitraryFunction(arry(0), arry(1), arry(2), arry(2), 1)
                        Case 4
                            ArbitraryFunction(arry(0), arry(1), arry(2), arry(3), 1)
                        Case Else
                            DispContant("RationalFit函数只接受2-4个参数", False)
                    End Select
                Case "readtext"
                    If n = 1 Then
                        ReadText(arry(0))
                    Else
                        DispContant("ReadText函数只接受1个参数", False)
                    End If
                Case "readfrombin"
                    If n = 2 Then
                        ' An omitted third argument becomes an empty string.
                        ReadFromBin(arry(0), arry(1), "")
                    ElseIf n = 3 Then
                        ReadFromBin(arry(0), arry(1), arry(2))
                    Else
                        DispContant("ReadFromBin函数只接受2-3个参数", False)
                    End If
                Case "readsymvectorincol"
                    ' The second user argument fills the fourth parameter and the third fills the
                    ' second, so readsymvectorincol(s,a,b,c) calls ReadSymVector(s,b,c,a,True).
                    ' Omitted values default to "1", "1" and "". The row variant below differs
                    ' only by passing False.
                    Select Case n
                        Case 1
                            ReadSymVector(arry(0), "1", "", "1", True) '1-4个参数
                        Case 2
                            ReadSymVector(arry(0), "1", "", arry(1), True) '1-4个参数
                        Case 3
                            ReadSymVector(arry(0), arry(2), "", arry(1), True) '1-4个参数
                        Case 4
                            ReadSymVector(arry(0), arry(2), arry(3), arry(1), True) '1-4个参数
                        Case Else
                            DispContant("ReadSymVectorInCol函数只接受1-4个参数", False)
                    End Select
                Case "readsymvectorinrow"
                    Select Case n
                        Case 1
                            ReadSymVector(arry(0), "1", "", "1", False)
                        Case 2
                            ReadSymVector(arry(0), "1", "", arry(1), False)
                        Case 3
                            ReadSymVector(arry(0), arry(2), "", arry(1), False)
                        Case 4
                            ReadSymVector(arry(0), arry(2), arry(3), arry(1), False)
                        Case Else
                            DispContant("ReadSymVectorInRow函数只接受1-4个参数", False)
                    End Select
                Case "rmbinword" 'rmbinword(x)
                    If n = 1 Then
                        RMBInWord(arry(0))
                    Else
                        DispContant("RMBInWord只接受1个参数", False)
                    End If
                Case "reverse"
                    If n = 1 Then
                        Reverse(arry(0), Names(0))
                    Else
                        DispContant("Reverse只接收1个参数", False)
                    End If
                Case "reversecol"
                    If n = 1 Then
                        ReverseCol(arry(0))
                    Else
                        DispContant("ReverseCol只接收1个参数", False)
                    End If
                Case "removerepeatbycol" 'removerepeatbycol(matrix,NONumber) 只接受2个参数//可能会用来过滤矩阵中包含**的行 removerepeatbycol(matrix,["**",NONumber])
                    If n = 2 Then
                        ' removerepeatbycol and removerepeat share RemoveRepeat. Here the second
                        ' argument is passed with True; removerepeat passes "" with False.
                        RemoveRepeat(arry(0), arry(1), True)
                    Else
                        DispContant("RemoveRepeatByCol只接收2个参数", False)
                    End If
                Case "removerepeat"
                    If n = 1 Then
                        RemoveRepeat(arry(0), "", False) 'removerepeat(x)
                    Else
                        DispContant("RemoveRepeat只接收1个参数", False)
                    End If
                Case "remove"
                    ' remove and removebyindex share ReMove with the same two arguments; only the
                    ' final flag differs, False here and True for removebyindex.
                    If n = 2 Then
                        ReMove(arry(0), arry(1), False) 'remove(matrix,numstr) 矩阵的例子m2=[1,2;3,4;2,3];m3=remove(m2, 2)
                    Else
                        DispContant("ReMove只接收2个参数", False)
                    End If
                Case "removebycol"
                    If n = 4 Then
                        RemoveByCol(arry(0), arry(1), arry(2), arry(3)) '注意他和removebyindex处理row不一样
                    Else
                        DispContant("RemoveByCol只接收4个参数", False)
                    End If
                Case "removebyindex" 'removebyindex(x,num), x:sym1:string,num,string
                    If n = 2 Then
                        ReMove(arry(0), arry(1), True)
                    Else
                        DispContant("ReMoveByIndex只接收2个参数", False)
                    End If
                Case "replace" 'replace(string,str,newstr)
                    If n > 2 Then
                        ' The raw text after the first comma is passed on, not the split
                        ' arguments, so commas inside the new text survive. For context "s,a,b":
                        ' IndexOf gives 1, n becomes 2, and Mid(context, 3, 3) yields "a,b". n is
                        ' ByRef, so the caller also sees this new value.
                        n = context.IndexOf(",") + 1
                        context = Mid(context, n + 1, context.Length - n)
                        SymReplaceSym(arry(0), context, Names(0))
                    ElseIf n = 2 Then
                        ' With two arguments, "x," followed by the second argument is passed to
                        ' SymReplaceValue as one string.
                        SymReplaceValue(arry(0), "x," & arry(1), Names(0))
                    Else
                        DispContant("replace接收的参数个数必须大于1", False)
                    End If
                Case "replacevalue"
                    If n = 3 Then
                        ReplaceValue(arry(0), arry(1), arry(2))
                    Else
                        DispContant("ReplaceValue接收的参数个数为3", False)
                    End If
                Case "regularexpressions" 'regularexpressions(string,pattern[,splitstr])
                    Select Case n
                        Case 1
                            ' A single argument sends an empty pattern and "screen" as the third
                            ' parameter. Two arguments send an empty third parameter.
                            RegularExpressions(arry(0), "", "screen", Names(0))
                        Case 2
                            RegularExpressions(arry(0), arry(1), "", Names(0))
                        Case 3
                            RegularExpressions(arry(0), arry(1), arry(2), Names(0))
                        Case Else
                            DispContant("RegularExpressions只接收1-3个参数", False)
                    End Select
                Case "regularexpressionfind" 'regularexpressionfind(string,pattern,splitstr)
                    Select Case n
                        Case 2
                            ' VB string literals have no escape sequences, so this default
                            ' separator is passed on as the two characters backslash and n.
                            RegularExpressionFind(arry(0), arry(1), "\n") 'regularexpressionfind(string,pattern,splitstr)
                        Case 3
                            RegularExpressionFind(arry(0), arry(1), arry(2))
                        Case Else
                            DispContant("RegularExpressionFind只接收2-3个参数", False)
                    End Select
                Case "regularexpressionreplace"
                    If n = 1 Then
                        RegularExpressionReplace(arry(0))
                    Else
                        DispContant("RegularExpressionReplace只接收1个参数", False)
                    End If
                Case "reflectionnet"
                    If n = 1 Then
                        ' The key event arguments are passed along with the single argument.
                        ReflectionNET(arry(0), e)
                    Else
                        DispContant("ReflectionNET函数只接受1个参数", False)
                    End If
                Case "radiantodegree"
                    If n = 1 Then
                        MathCalculate(arry(0), APIFunType_E.RadianToDegree_E)
                    Else
                        DispContant("RadianToDegree函数只接受1个参数", False)
                    End If
                Case "rotate90"
                    If n = 1 Then
                        ' The single argument is passed to OneVarFun1 with the fixed selector 22.
                        OneVarFun1(arry(0), 22)
                    Else
                        DispContant("Rotate90只接收1个参数", False)
                    End If
                Case "rincompletegammalower" 'rincompletegammalower(s,x)=gammalower(s,x)/gamma(s)
                    ' No count is checked here. The whole arry and the count 2 go to mulVarFun,
                    ' and the enum value selects the function; the upper variant below is handled
                    ' the same way.
                    mulVarFun(arry, 2, APIFunType_E.RIncompleteGammaLower_E)
                    Exit Sub
                Case "rincompletegammaupper" 'rincompletegammaupper(s,x)=gammaupper(s,x)/gamma(s)
                    mulVarFun(arry, 2, APIFunType_E.RIncompleteGammaUpper_E)
                    Exit Sub
                ' An unlisted name in this last group also sets IsRun, exactly as in the rand and
                ' run groups.
                Case Else
                    IsRun = True
            End Select
        End If
    End Sub

End Class
