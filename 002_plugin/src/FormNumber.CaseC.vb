' Routes commands whose names begin with the letter c to the math, matrix, coordinate, plotting,
' decision-tree and utility handlers of the FormNumber form. Case_c receives the command name,
' which is compared against lowercase literals, along with the argument array and its count. It
' checks how many arguments that command allows, then either calls the handler or prints a Chinese
' usage message through DispContant. Names are matched in three groups: those starting with "co",
' those starting with "cart", and all the rest. A name that its group does not know sets IsRun to
' True instead of printing anything.
Imports System.Net.Sockets
Imports System.Math
Imports MathSword
Imports TalteVio

Partial Public Class FormNumber
    Inherits Form

    ''' <summary>
    ''' Most branches check n as the argument count, while the cart group checks arry.Length
    ''' directly. IsRun is only ever assigned True here and never cleared, so its value on entry
    ''' decides the result for matched commands. comment, arry and n are only read, even though they
    ''' are passed ByRef. e is forwarded only to Plot3D.
    ''' </summary>
    Private Sub Case_c(ByRef comment As String, ByRef arry() As String, ByRef n As Integer, ByRef IsRun As Boolean, ByRef e As KeyEventArgs)

        ' The prefix test sends every "co…" name into this Select, and the Exit Sub below stops
        ' any of them from reaching the later groups. For example, "cot" is handled here, while
        ' "csc" fails this test and lands in the final Select.
        If comment.StartsWith("co") Then
            Select Case comment
                Case "contour"
                    ' Plot3D gets the whole argument array and the key event, with no count check
                    ' here. The integer picks the plot kind: 4 for contour, 1 for cloud and 8 for
                    ' cloud2.
                    Plot3D(arry, 4, e)
                Case "cond"
                    If n = 1 Then
                        ' Cond and Cond2 share one handler and differ only by the Boolean flag,
                        ' which is False here and True for cond2.
                        Cond(arry(0), False)
                    Else
                        DispContant("Cond只接受1个参数", False)
                    End If
                Case "cond2"
                    If n = 1 Then
                        Cond(arry(0), True)
                    Else
                        DispContant("Cond2只接受1个参数", False)
                    End If
                Case "cos"
                    If n = 1 Then
                        ' Plain trig, hyperbolic and integral functions go to MathCalculate, with
                        ' an APIFunType_E value choosing the function.
                        MathCalculate(arry(0), APIFunType_E.Cos_E)
                    Else
                        DispContant("Cos函数只接受1个参数", False)
                    End If
                Case "cosm"
                    If n = 1 Then
                        ' The M-suffixed variants go through OneVarFun1 instead of MathCalculate,
                        ' each with its own integer code: 36 for cosm, 40 for coshm, 44 for cotm
                        ' and 48 for cothm. Changing a code changes which operation OneVarFun1
                        ' runs.
                        OneVarFun1(arry(0), 36)
                    Else
                        DispContant("CosM只接受1个参数.", False)
                    End If
                Case "coshm"
                    If n = 1 Then
                        OneVarFun1(arry(0), 40)
                    Else
                        DispContant("CoshM只接受1个参数.", False)
                    End If
                Case "cot"
                    If n = 1 Then
                        MathCalculate(arry(0), APIFunType_E.Cot_E)
                    Else
                        DispContant("Cot函数只接受1个参数", False)
                    End If
                Case "cotm"
                    If n = 1 Then
                        OneVarFun1(arry(0), 44)
                    Else
                        DispContant("CotM只接受1个参数.", False)
                    End If
                Case "cosh"
                    If n = 1 Then
                        MathCalculate(arry(0), APIFunType_E.Cosh_E)
                    Else
                        DispContant("Cosh函数只接受1个参数", False)
                    End If
                Case "coth"
                    If n = 1 Then
                        MathCalculate(arry(0), APIFunType_E.Coth_E)
                    Else
                        DispContant("Coth函数只接受1个参数", False)
                    End If
                Case "cothm"
                    If n = 1 Then
                        OneVarFun1(arry(0), 48)
                    Else
                        DispContant("CothM只接受1个参数.", False)
                    End If
                Case "cosintegral"
                    If n = 1 Then
                        MathCalculate(arry(0), APIFunType_E.CosineIntegral_E)
                    Else
                        DispContant("CosIntegral函数只接受1个参数", False)
                    End If
                Case "coshintegral"
                    If n = 1 Then
                        MathCalculate(arry(0), APIFunType_E.CoshIntegral_E)
                    Else
                        DispContant("CoshIntegral函数只接受1个参数", False)
                    End If
                Case "colmul"
                    If n = 1 Then
                        ColMul(arry(0))
                    Else
                        DispContant("ColMul只接受1个参数", False)
                    End If
                ' All compressed-storage commands share CompressedStorage, and the last argument
                ' picks the operation. The codes are 1 for LDL decomposition, 5 for LL
                ' decomposition, 2 for LDL solve, 6 for LL solve, 3 for the plain solve, 7 for
                ' solve2 and 4 for multiply.
                Case "compressdecompositionldl"
                    If n = 2 Then
                        ' Decomposition takes only two inputs, so an empty string fills the third
                        ' operand slot.
                        CompressedStorage(arry(0), arry(1), "", 1)
                    Else
                        DispContant("CompressDecompositionLDL只接受2个参数", False)
                    End If
                Case "compressdecompositionll"
                    If n = 2 Then
                        CompressedStorage(arry(0), arry(1), "", 5)
                    Else
                        DispContant("CompressDecompositionLL只接受2个参数", False)
                    End If
                Case "compresssolveequationldl"
                    If n = 3 Then
                        CompressedStorage(arry(0), arry(1), arry(2), 2)
                    Else
                        DispContant("CompressSolveEquationLDL只接受3个参数", False)
                    End If
                Case "compresssolveequationll"
                    If n = 3 Then
                        CompressedStorage(arry(0), arry(1), arry(2), 6)
                    Else
                        DispContant("CompressSolveEquationLL只接受3个参数", False)
                    End If
                Case "compresssolveequation"
                    If n = 3 Then
                        CompressedStorage(arry(0), arry(1), arry(2), 3)
                    Else
                        DispContant("CompressSolveEquation只接受3个参数", False)
                    End If
                Case "compresssolveequation2"
                    If n = 3 Then
                        CompressedStorage(arry(0), arry(1), arry(2), 7)
                    Else
                        DispContant("CompressSolveEquation2只接受3个参数", False)
                    End If
                Case "compressmul"
                    If n = 3 Then
                        CompressedStorage(arry(0), arry(1), arry(2), 4)
                    Else
                        DispContant("CompressMul只接受3个参数", False)
                    End If
                Case "convolution"
                    If n = 1 Then
                        ' With one argument, arry(0) is passed as both operands. In both forms
                        ' Names(0) is passed as the third argument.
                        Convolution(arry(0), arry(0), Names(0))
                    ElseIf n = 2 Then
                        Convolution(arry(0), arry(1), Names(0))
                    Else
                        DispContant("Convolution只接受1-2个参数", False)
                    End If
                Case "continuefraction"
                    Select Case n
                        Case 1
                            ' A missing second argument defaults to the string "10", so
                            ' continuefraction(x) behaves as continuefraction(x, 10).
                            ContinueFraction(arry(0), "10")
                        Case 2
                            ContinueFraction(arry(0), arry(1))
                        Case Else
                            DispContant("ContinueFraction只接受1-2个参数", False)
                    End Select
                Case "colorargb"
                    ColorArgb(arry(0))
                Case "compilevbnetcode"
                    If n = 1 Then
                        ' The optional second argument is replaced by an empty string when absent;
                        ' CountCodeLine below follows the same pattern.
                        CompileVBNETCode(arry(0), "")
                    ElseIf n = 2 Then
                        CompileVBNETCode(arry(0), arry(1))
                    Else
                        DispContant("CompileVBNETCode只接受1-2个参数", False)
                    End If
                Case "convolution1d"
                    If n = 2 Then
                        ' TwoMatrixVar with mode 0 serves convolution1d, and both operands are
                        ' required.
                        TwoMatrixVar(arry(0), arry(1), 0)
                    Else
                        DispContant("Convolution1D只接受1-2个参数", False)
                    End If
                Case "contiindexsum"
                    If n = 2 Then
                        ' ContiIndexSum and ContiIndexSumPos share one method and differ only by
                        ' the Boolean third argument.
                        ContiIndexSum(arry(0), arry(1), False)
                    Else
                        DispContant("ContiIndexSum只接受2个参数", False)
                    End If
                Case "contiindexsumpos"
                    If n = 2 Then
                        ContiIndexSum(arry(0), arry(1), True)
                    Else
                        DispContant("ContiIndexSumPos只接受2个参数", False)
                    End If
                Case "countcodeline"
                    If n = 1 Then
                        CountCodeLine(arry(0), "")
                    ElseIf n = 2 Then
                        CountCodeLine(arry(0), arry(1))
                    Else
                        DispContant("CountCodeLine只接受1-2个参数", False)
                    End If
                Case "coorllatoecef"
                    ' Every coordinate command passes the whole array to CoorFun with an
                    ' SLAMFunType_E selector, but the allowed counts differ. LLA-to-ECEF and
                    ' ECEF-to-LLA take fewer than four arguments. The ENU conversions and
                    ' CoorDistForLLA take two to four. Most WGS84/GCJ02/BD09 conversions take
                    ' fewer than six, while GCJ02-to-BD09 and BD09-to-GCJ02 take exactly one.
                    If n < 4 Then
                        CoorFun(arry, SLAMFunType_E.CoorLLAtoECEF_E)
                    Else
                        DispContant("CoorLLAtoECEF只接受1-3个参数", False)
                    End If
                Case "coorllatoenu"
                    ' The test (n > 1 And n < 5) admits 2, 3 or 4. And evaluates both sides, which
                    ' is harmless here because both are plain comparisons.
                    If (n > 1 And n < 5) Then
                        CoorFun(arry, SLAMFunType_E.CoorLLAtoENU_E)
                    Else
                        DispContant("CoorLLAtoENU只接受2-4个参数", False)
                    End If
                Case "coorenutoecef"
                    If (n > 1 And n < 5) Then
                        CoorFun(arry, SLAMFunType_E.CoorENUtoECEF_E)
                    Else
                        DispContant("CoorENUtoECEF只接受2-4个参数", False)
                    End If
                Case "coorenutolla"
                    If (n > 1 And n < 5) Then
                        CoorFun(arry, SLAMFunType_E.CoorENUtoLLA_E)
                    Else
                        DispContant("CoorENUtoLLa只接受2-4个参数", False)
                    End If
                Case "cooreceftolla"
                    If n < 4 Then
                        CoorFun(arry, SLAMFunType_E.CoorECEFtoLLA_E)
                    Else
                        DispContant("CoorECEFtoLLA只接受1-3个参数", False)
                    End If
                Case "cooreceftoenu"
                    If (n > 1 And n < 5) Then
                        CoorFun(arry, SLAMFunType_E.CoorECEFtoENU_E)
                    Else
                        DispContant("CoorECEFtoENU只接受2-4个参数", False)
                    End If
                Case "coordistforlla"
                    If (n > 1 And n < 5) Then
                        CoorFun(arry, SLAMFunType_E.CoorDistForLLA_E)
                    Else
                        DispContant("CoorDistForLLA只接受2-4个参数", False)
                    End If
                Case "coorwgs84togcj02"
                    If n < 6 Then
                        CoorFun(arry, SLAMFunType_E.CoorWGS84ToGCJ02_E)
                    Else
                        DispContant("CoorWGS84ToGCJ02只接受1-5个参数", False)
                    End If
                Case "coorgcj02towgs84"
                    If n < 6 Then
                        CoorFun(arry, SLAMFunType_E.CoorGCJ02ToWGS84_E)
                    Else
                        DispContant("CoorGCJ02ToWGS84只接受1-5个参数", False)
                    End If
                Case "coorgcj02tobd09"
                    If n = 1 Then
                        CoorFun(arry, SLAMFunType_E.CoorGCJ02ToBD09_E)
                    Else
                        DispContant("CoorGCJ02ToBD09只接受1个参数", False)
                    End If
                Case "coorbd09towgs84"
                    If n < 6 Then
                        CoorFun(arry, SLAMFunType_E.CoorBD09ToWGS84_E)
                    Else
                        DispContant("CoorBD09ToWGS84只接受1-5个参数", False)
                    End If
                Case "coorbd09togcj02"
                    If n = 1 Then
                        CoorFun(arry, SLAMFunType_E.CoorBD09ToGCJ02_E)
                    Else
                        DispContant("CoorBD09ToGCJ02只接受1个参数", False)
                    End If
                Case "coorwgs84tobd09"
                    If n < 6 Then
                        CoorFun(arry, SLAMFunType_E.CoorWGS84ToBD09_E)
                    Else
                        DispContant("CoorWGS84ToBD09只接受1-5个参数", False)
                    End If
                Case Else
                    ' An unknown "co…" name is reported only through IsRun, without printing a
                    ' message.
                    IsRun = True
            End Select
            ' Leaves after any "co…" name, matched or not, so the cart and final groups never see
            ' it.
            Exit Sub
        End If

        ' Reached only when the name does not start with "co". This group measures arguments by
        ' arry.Length rather than n and ends with the same Exit Sub.
        If comment.StartsWith("cart") Then
            Select Case comment
                Case "cartcreate"
                    If arry.Length = 1 Then
                        ' CARTCreate is the only cart command with its own method. Every other
                        ' cart command goes through CARTFun with an operation code.
                        CARTCreate()
                    Else
                        DispContant("CARTCreate不接受参数", False)
                    End If
                Case "carttrain"
                    If arry.Length = 1 Then
                        ' CARTFun receives the whole array and a code: 0 train, 1 stop, 2 get
                        ' input size, 3 is-train, 4 predict, 5 set limit condition, 6 set data.
                        CARTFun(arry, 0)
                    Else
                        DispContant("CARTTrain只接受1个参数", False)
                    End If
                Case "cartstop"
                    If arry.Length = 1 Then
                        CARTFun(arry, 1)
                    Else
                        DispContant("CARTStop只接受1个参数", False)
                    End If
                Case "cartgetinputsize"
                    If arry.Length = 1 Then
                        CARTFun(arry, 2)
                    Else
                        DispContant("CARTGetInputSize只接受1个参数", False)
                    End If
                Case "cartistrain"
                    If arry.Length = 1 Then
                        CARTFun(arry, 3)
                    Else
                        DispContant("CARTIsTrain只接受1个参数", False)
                    End If
                Case "cartpredict"
                    If arry.Length = 2 Then
                        CARTFun(arry, 4)
                    Else
                        DispContant("CARTPredict只接受2个参数", False)
                    End If
                Case "cartsetlimitcondition"
                    ' Lengths 2 through 5 pass. For example, 3 calls CARTFun with code 5, while 6
                    ' falls through to the usage message.
                    If arry.Length > 1 And arry.Length < 6 Then
                        CARTFun(arry, 5)
                    Else
                        DispContant("CARTSetLimitCondition只接受2 - 5个参数", False)
                    End If
                Case "cartsetdata"
                    ' Set data needs at least three entries, one more than the limit-condition
                    ' command, but the same upper bound of five.
                    If arry.Length > 2 And arry.Length < 6 Then
                        CARTFun(arry, 6)
                    Else
                        DispContant("CARTSetData只接受3 - 5个参数", False)
                    End If
                Case Else
                    IsRun = True
            End Select
            Exit Sub
        End If

        ' Handles c-commands that match neither prefix, such as cloud, clone, csc, cmoment,
        ' cylindfit, callfunction and the Clausen family. Reaching this point means both earlier
        ' prefix tests failed.
        Select Case comment
            Case "cloud"
                Plot3D(arry, 1, e)
            Case "clone"
                If n = 1 Then
                    ObjectClone(arry(0))
                Else
                    DispContant("Clone函数只接受1个参数", False)
                End If
            Case "cloud2"
                Plot3D(arry, 8, e)
            Case "csc"
                If n = 1 Then
                    MathCalculate(arry(0), APIFunType_E.Csc_E)
                Else
                    DispContant("Csc函数只接受1个参数", False)
                End If
            Case "csch"
                If n = 1 Then
                    MathCalculate(arry(0), APIFunType_E.Csch_E)
                Else
                    DispContant("Csch函数只接受1个参数", False)
                End If
            Case "cmoment"
                Select Case n
                    Case 1
                        ' Moment's second parameter holds the optional third user argument and its
                        ' third parameter holds the order. With one argument the order defaults to
                        ' "2" and the second parameter is empty. For cmoment(x, k, y) the call
                        ' becomes Moment(x, y, k, Names(0), 2), so the user's second and third
                        ' arguments swap positions. The trailing 2 is fixed for cmoment in every
                        ' branch.
                        Moment(arry(0), "", "2", Names(0), 2)
                    Case 2
                        Moment(arry(0), "", arry(1), Names(0), 2)
                    Case 3
                        Moment(arry(0), arry(2), arry(1), Names(0), 2)
                    Case Else
                        DispContant("Cmoment只接受1-3个参数", False)
                End Select
            Case "cylindfit"
                If n = 3 Then
                    CylindFit(arry(0), arry(1), arry(2))
                Else
                    DispContant("CylindFit只接受3个参数", False)
                End If
            Case "callfunction"
                If n >= 3 Then
                    ' CallFunction receives the whole array, so any count of three or more is
                    ' forwarded without further checks here.
                    CallFunction(arry)
                Else
                    DispContant("CallFunction接收的参数不能少于3个", False)
                End If
            Case "calfirstorderdiff"
                If n = 2 Then
                    ' Both inputs are required. Any other count prints the usage message and makes
                    ' no call.
                    CalFirstOrderDiff(arry(0), arry(1))
                Else
                    DispContant("CalFirstOrderDiff只接收2个参数", False)
                End If
            Case "clausen"
                If n = 2 Then
                    ' The three Clausen variants share TwoParamFun and pick their function through
                    ' APIFunType_E, so each needs exactly two arguments.
                    TwoParamFun(arry(0), arry(1), APIFunType_E.Clausen_E)
                Else
                    DispContant("Clausen只接受2个参数", False)
                End If
            Case "clausenc"
                If n = 2 Then
                    TwoParamFun(arry(0), arry(1), APIFunType_E.ClausenC_E)
                Else
                    DispContant("ClausenC只接受2个参数", False)
                End If
            Case "clausens"
                If n = 2 Then
                    TwoParamFun(arry(0), arry(1), APIFunType_E.ClausenS_E)
                Else
                    DispContant("ClausenS只接受2个参数", False)
                End If
            Case Else
                ' An unmatched name in the final group also sets IsRun, and nothing is printed.
                IsRun = True
        End Select
    End Sub

End Class
