' Routes command names that start with t, v or x to the form's worker methods, one partial-class
' method per initial letter. Each method takes the lowercased name in comment, the argument
' strings in arry and the argument count in n. It checks n against the counts the command allows
' and fills any omitted positions with fixed defaults. A wrong count sends a message through
' DispContant instead of calling the worker. An unknown name only sets IsRun to True, so the
' caller can tell that nothing in this letter group matched.
Imports Microsoft.VisualBasic.FileIO
Imports MathWord
Imports svchost

Partial Public Class FormNumber
    Inherits Form

    ''' <summary>
    ''' Every branch tests n before reading arry, so arry must hold at least n entries for the
    ''' indexes used here to stay in range.
    ''' </summary>
    Private Sub Case_t(ByRef comment As String, ByRef arry() As String, ByRef n As Integer, ByRef IsRun As Boolean, ByRef e As KeyEventArgs)
        ' Names starting with "time" are matched only by the first Select, so a "time…" name not
        ' listed there sets IsRun even if the second Select would have matched it.
        If comment.StartsWith("time") Then
            ' The timer commands all call timerFun and differ only in the integer mode passed as
            ' the third argument; absent arguments are sent as empty strings.
            Select Case comment   't时间相关函数
                Case "timetoxlsnumber"
                    If n = 1 Then
                        XlsFormatTime(arry(0), True)
                    Else
                        DispContant("TimeToXlsNumber仅接受1个参数", 0)
                    End If
                Case "timercreate"
                    If n = 1 Then
                        timerFun("", "", 255)
                    Else
                        DispContant("timerCreate不接受参数", 0)
                    End If
                Case "timerrun"
                    If n = 1 Then
                        timerFun(arry(0), "", 0)
                    Else
                        DispContant("timerRun仅接受1个参数", 0)
                    End If
                Case "timersetcode"
                    If n = 2 Then
                        timerFun(arry(0), arry(1), 4)
                    Else
                        DispContant("timerSetCode仅接受2个参数", 0)
                    End If
                ' With one argument the second timerFun argument is empty; with two, the second
                ' user argument fills it.
                Case "timersetfixed"
                    If n = 1 Then
                        timerFun(arry(0), "", 3)
                    ElseIf n = 2 Then
                        timerFun(arry(0), arry(1), 3)
                    Else
                        DispContant("timerSetFixed仅接受1-2个参数", 0)
                    End If
                Case "timersettime"
                    If n = 2 Then
                        timerFun(arry(0), arry(1), 2)
                    Else
                        DispContant("timerSetTime仅接受2个参数", 0)
                    End If
                Case "timerstop"
                    If n = 1 Then
                        timerFun(arry(0), "", 1)
                    Else
                        DispContant("timerStop仅接受1个参数", 0)
                    End If
                Case Else
                    ' Setting IsRun is the only effect of an unmatched name; no message is shown.
                    IsRun = True
            End Select
        Else
            Select Case comment   't系列函数
                Case "transf"   '坐标转换函数
                    ' The argument count picks which CoorTransf slots are filled: with 3 arguments
                    ' the third user value goes to CoorTransf's fourth slot, and slots three, five
                    ' and six are empty. For example transf(a,b,c) becomes CoorTransf(a, b, "", c,
                    ' "", "", Names(0)).
                    Select Case n
                        Case 3
                            CoorTransf(arry(0), arry(1), "", arry(2), "", "", Names(0))
                        Case 5
                            CoorTransf(arry(0), arry(1), arry(2), arry(3), arry(4), "", Names(0))
                        Case 6
                            CoorTransf(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), Names(0))
                        Case Else
                            DispContant("transf只接受3、5、6个参数", 0)
                    End Select
                Case "tan"
                    If n = 1 Then
                        ' The plain forms tan and tanh go through MathCalculate with an enum
                        ' value. The "m" forms below call OneVarFun1 with an integer code instead.
                        MathCalculate(arry(0), APIFunType_E.Tan_E)
                    Else
                        DispContant("Tan只接受1个参数.", 0)
                    End If
                Case "tanm"
                    If n = 1 Then
                        OneVarFun1(arry(0), 43)
                    Else
                        DispContant("TanM只接受1个参数.", 0)
                    End If
                Case "tanh"
                    If n = 1 Then
                        MathCalculate(arry(0), APIFunType_E.Tanh_E)
                    Else
                        DispContant("Tanh只接受1个参数.", 0)
                    End If
                Case "tanhm"
                    If n = 1 Then
                        OneVarFun1(arry(0), 47)
                    Else
                        DispContant("TanhM只接受1个参数.", 0)
                    End If
                Case "truncate"
                    If n = 1 Then
                        MathCalculate(arry(0), APIFunType_E.Truncate_E)
                    Else
                        DispContant("Truncate只接受1个参数.", 0)
                    End If
                ' testt, testf, testz and testx2 share Test and differ only in the integer third
                ' argument (0, 1, 5, 2). Each needs exactly two arguments.
                Case "testt"
                    If n = 2 Then
                        Test(arry(0), arry(1), 0, Names(0))
                    Else
                        DispContant("TestT只接受2个参数", 0)
                    End If
                ' The testt1/testt2/testtpearson/testtspearman family calls DataTest with mode 1
                ' to 4. When only two arguments are given, the third is filled with the string
                ' "0.05"; a third user argument replaces it.
                Case "testt1"
                    If n = 2 Then
                        DataTest(arry(0), arry(1), "0.05", 1)
                    ElseIf n = 3 Then
                        DataTest(arry(0), arry(1), arry(2), 1)
                    Else
                        DispContant("TestT1只接受2-3个参数", 0)
                    End If
                Case "testt2"
                    If n = 2 Then
                        DataTest(arry(0), arry(1), "0.05", 2)
                    ElseIf n = 3 Then
                        DataTest(arry(0), arry(1), arry(2), 2)
                    Else
                        DispContant("TestT2只接受2-3个参数", 0)
                    End If
                Case "testtpearson"
                    If n = 2 Then
                        DataTest(arry(0), arry(1), "0.05", 3)
                    ElseIf n = 3 Then
                        DataTest(arry(0), arry(1), arry(2), 3)
                    Else
                        DispContant("TestTPearson只接受2-3个参数", 0)
                    End If
                Case "testtspearman"
                    If n = 2 Then
                        DataTest(arry(0), arry(1), "0.05", 4)
                    ElseIf n = 3 Then
                        DataTest(arry(0), arry(1), arry(2), 4)
                    Else
                        DispContant("TestTSpearman只接受2-3个参数", 0)
                    End If
                Case "testf"
                    If n = 2 Then
                        Test(arry(0), arry(1), 1, Names(0))
                    Else
                        DispContant("TestF只接受2个参数", 0)
                    End If
                Case "testz"
                    If n = 2 Then
                        Test(arry(0), arry(1), 5, Names(0))
                    Else
                        DispContant("TestZ只接受2个参数", 0)
                    End If
                Case "testx2"
                    If n = 2 Then
                        Test(arry(0), arry(1), 2, Names(0))
                    Else
                        DispContant("TestX2只接受2个参数", 0)
                    End If
                Case "toeplitz"
                    If n = 1 Then
                        ' With one argument the same value is passed as both Toeplitz parameters,
                        ' so Toeplitz(a) behaves as Toeplitz(a, a).
                        Toeplitz(arry(0), arry(0), Names(0))
                    ElseIf n = 2 Then
                        Toeplitz(arry(0), arry(1), Names(0))
                    Else
                        DispContant("Toeplitz只接受2-5个参数", 0)
                    End If
                Case "tonumberrun"
                    If n = 2 Then
                        ' The whole arry is passed, not single elements, after the count is
                        ' confirmed to be exactly 2.
                        ToNumberRun(arry, Names(0))
                    Else
                        DispContant("ToNumberRun只接收2个参数", 0)
                    End If
                Case "txtread"
                    ' For reads, the first user argument always lands in TextFun's first slot, and
                    ' omitted later arguments become empty strings.
                    Select Case n
                        Case 1
                            TextFun(arry(0), "", "", False)
                        Case 2
                            TextFun(arry(0), arry(1), "", False)
                        Case 3
                            TextFun(arry(0), arry(1), arry(2), False)
                        Case Else
                            DispContant("TxtRead只接收1-3个参数", 0)
                    End Select
                Case "txtwrite"
                    ' For writes, the first user argument goes to TextFun's second slot and the
                    ' second goes to its first slot. For example txtwrite(a,b) becomes TextFun(b,
                    ' a, "", True), and txtwrite(a) leaves the first slot empty.
                    Select Case n
                        Case 1
                            TextFun("", arry(0), "", True)
                        Case 2
                            TextFun(arry(1), arry(0), "", True)
                        Case 3
                            TextFun(arry(1), arry(0), arry(2), True)
                        Case Else
                            DispContant("TxtWrite只接收1-3个参数", 0)
                    End Select
                Case "txtwintolinux"
                    If n = 1 Then
                        ' The two line-ending conversions share TxtTransLinusAndWin and differ
                        ' only in the Boolean: False for Windows to Linux, True for Linux to
                        ' Windows.
                        TxtTransLinusAndWin(arry(0), False)
                    Else
                        DispContant("TxtWinToLinux只接收1个参数", 0)
                    End If
                Case "txtlinuxtowin"
                    If n = 1 Then
                        TxtTransLinusAndWin(arry(0), True)
                    Else
                        DispContant("TxtLinuxToWin只接收1个参数", 0)
                    End If
                Case Else
                    IsRun = True
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Same contract as Case_t: match comment, check n, call a worker, or set IsRun when the name
    ''' is unknown.
    ''' </summary>
    Private Sub Case_v(ByRef comment As String, ByRef arry() As String, ByRef n As Integer, ByRef IsRun As Boolean, ByRef e As KeyEventArgs)
        Select Case comment
            ' The three ValueMapping commands differ only in the last argument: 1 for row, -1 for
            ' column, 0 for the whole value. Omitted bounds default to "-1" and "1", so
            ' valuemappingrow(m, 0) becomes ValueMapping(m, "0", "1", Names(0), 1).
            Case "valuemappingrow"
                Select Case n
                    Case 1
                        ValueMapping(arry(0), "-1", "1", Names(0), 1)
                    Case 2
                        ValueMapping(arry(0), arry(1), "1", Names(0), 1)
                    Case 3
                        ValueMapping(arry(0), arry(1), arry(2), Names(0), 1)
                    Case Else
                        DispContant("ValueMappingRow只接收1-3个参数", 0)
                End Select
            Case "valuemappingcol"
                Select Case n
                    Case 1
                        ValueMapping(arry(0), "-1", "1", Names(0), -1)
                    Case 2
                        ValueMapping(arry(0), arry(1), "1", Names(0), -1)
                    Case 3
                        ValueMapping(arry(0), arry(1), arry(2), Names(0), -1)
                    Case Else
                        DispContant("ValueMappingCol只接收1-3个参数", 0)
                End Select
            Case "valuemapping"  '将数值映射到-1到1之间
                Select Case n
                    Case 1
                        ValueMapping(arry(0), "-1", "1", Names(0), 0)
                    Case 2
                        ValueMapping(arry(0), arry(1), "1", Names(0), 0)
                    Case 3
                        ValueMapping(arry(0), arry(1), arry(2), Names(0), 0)
                    Case Else
                        DispContant("ValueMapping只接收1-3个参数", 0)
                End Select
            Case "variableisexist"
                ' No count check is made here; the whole arry is passed on whatever its length, so
                ' any handling of zero or many arguments is up to VariableIsExist.
                VariableIsExist(arry, Names(0))
            Case "variableisequ"
                If n = 2 Then
                    VariableIsEqu(arry(0), arry(1))
                Else
                    DispContant("VariableIsEqu只接收2个参数", 0)
                End If
            Case "vectorcross"  '向量叉乘
                ' Cross product alone also accepts one argument, passing an empty string as the
                ' second vector; dot and angle require two.
                If n = 2 Then
                    ' VectorFun's third argument selects the operation: 0 for cross, 1 for dot, 2
                    ' for the angle cosine.
                    VectorFun(arry(0), arry(1), 0)
                ElseIf n = 1 Then
                    VectorFun(arry(0), "", 0)
                Else
                    DispContant("VectorCross只接收1或者2个参数", 0)
                End If
            Case "vectordot"  '向量点乘
                If n = 2 Then
                    VectorFun(arry(0), arry(1), 1)
                Else
                    DispContant("VectorDot只接收2个参数", 0)
                End If
            Case "vectorangle"  '向量夹角余弦
                If n = 2 Then
                    VectorFun(arry(0), arry(1), 2)
                Else
                    DispContant("VectorAngle只接收2个参数", 0)
                End If
            Case "voigtfunk"  'Voigt函数
                If n = 2 Then
                    ' The six Voigt commands all call TwoParamFun with two arguments and differ
                    ' only in the APIFunType_E value passed.
                    TwoParamFun(arry(0), arry(1), APIFunType_E.VoightK_E)
                Else
                    DispContant("VoigtFunK只接收2个参数", 0)
                End If
            Case "voigtfunl"  'Voigt函数
                If n = 2 Then
                    TwoParamFun(arry(0), arry(1), APIFunType_E.VoightL_E)
                Else
                    DispContant("VoigtFunL只接收2个参数", 0)
                End If
            Case "voigtdiffkx"  'Voigt函数
                If n = 2 Then
                    TwoParamFun(arry(0), arry(1), APIFunType_E.VoightDiffKX_E)
                Else
                    DispContant("VoigtDiffKX只接收2个参数", 0)
                End If
            Case "voigtdiffky"  'Voigt函数
                If n = 2 Then
                    TwoParamFun(arry(0), arry(1), APIFunType_E.VoightDiffKY_E)
                Else
                    DispContant("VoigtDiffKY只接收2个参数", 0)
                End If
            Case "voigtdifflx"  'Voigt函数
                If n = 2 Then
                    TwoParamFun(arry(0), arry(1), APIFunType_E.VoightDiffLX_E)
                Else
                    DispContant("VoigtDiffLX只接收2个参数", 0)
                End If
            Case "voigtdiffly"  'Voigt函数
                If n = 2 Then
                    TwoParamFun(arry(0), arry(1), APIFunType_E.VoightDiffLY_E)
                Else
                    DispContant("VoigtDiffLY只接收2个参数", 0)
                End If
            Case Else
                IsRun = True
        End Select
    End Sub
    ''' <summary>
    ''' Same contract as the other Case methods. Names beginning with "xml" are tested only against
    ''' the XML commands, and every other name goes to the second Select.
    ''' </summary>
    Private Sub Case_x(ByRef comment As String, ByRef arry() As String, ByRef n As Integer, ByRef IsRun As Boolean, ByRef e As KeyEventArgs)
        If comment.StartsWith("xml") Then
            Select Case comment
                Case "xmlcreate"
                    If n = 1 Then
                        ' XmlFun receives the user arguments and an integer mode (0 create, 1
                        ' select node, 2 inner text, 3 attribute, following the case names).
                        ' Single-argument forms pass an empty second string.
                        XmlFun(arry(0), "", 0)
                    Else
                        DispContant("XmlCreate只接受1个参数", 0)
                    End If
                Case "xmlselectnode"
                    If n = 2 Then
                        XmlFun(arry(0), arry(1), 1)
                    Else
                        DispContant("XmlSelectNode只接受2个参数", 0)
                    End If
                Case "xmlgetinnertext"
                    If n = 1 Then
                        XmlFun(arry(0), "", 2)
                    Else
                        DispContant("XmlGetInnerText只接受1个参数", 0)
                    End If
                Case "xmlgetattribute"
                    If n = 2 Then
                        XmlFun(arry(0), arry(1), 3)
                    Else
                        DispContant("XmlGetAttribute只接受2个参数", 0)
                    End If

                Case Else
                    ' An unmatched "xml…" name sets IsRun without trying x2disp, x2dis or xor,
                    ' though none of those start with "xml" anyway.
                    IsRun = True
            End Select
        Else
            Select Case comment
                Case "x2disp"  '卡方密度
                    If n = 2 Then
                        ' The user arguments are swapped and a constant "1" is inserted, with mode
                        ' 6 last. For example x2disp(a,b) becomes Beta(b, "1", a, Names(0), 6).
                        Beta(arry(1), "1", arry(0), Names(0), 6)
                    Else
                        DispContant("x2disp只接受2个参数", 0)
                    End If
                Case "x2dis"  '卡方分布
                    If n = 2 Then
                        ' x2dis keeps the user order and selects the calculation through
                        ' CalFunType_E.X2Dis_E rather than going through Beta like x2disp.
                        distributionFun(arry(0), arry(1), CalFunType_E.X2Dis_E)
                    Else
                        DispContant("x2dis只接受2个参数", 0)
                    End If
                Case "xor"  '异或函数
                    If n = 2 Then
                        ' BitRun gets both operands in order with mode 0 and Names(0); exactly two
                        ' arguments are required.
                        BitRun(arry(0), arry(1), 0, Names(0))
                    Else
                        DispContant("xor只接受2个参数", 0)
                    End If
                Case Else
                    IsRun = True
            End Select
        End If
    End Sub
End Class
