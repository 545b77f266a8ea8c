' Routes one parsed command to the form's worker methods, for a set of command names that all
' begin with "e". The command arrives as a name, an argument array and an argument count. The name
' is first sorted by prefix into one of three groups: spreadsheet commands ("excel"),
' expression-search commands ("express"), and a general math group. Within its group the name must
' match a case exactly. Each case checks the argument count, then rearranges or pads the arguments
' into the fixed signature its worker expects, or reports a count message through DispContant if
' the count is wrong. A name that matches no case is handed back to the caller by setting IsRun.
Imports TalteVio
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' comment holds the command name, arry its arguments in written order, and n is used as the
    ''' argument count. IsRun is only ever written True, in the three Case Else branches, and is
    ''' otherwise left as the caller passed it, so the caller must reset it beforehand to tell a
    ''' match from a miss. e is not read here.
    ''' </summary>
    Private Sub Case_e(ByRef comment As String, ByRef arry() As String,
                       ByRef n As Integer, ByRef IsRun As Boolean, ByRef e As KeyEventArgs)
        ' The prefix test runs before any exact match, so an unknown name beginning with "excel"
        ' ends in this group's Case Else and never reaches the general group below.
        If comment.StartsWith("excel") Then
            Select Case comment
                ' Each Excel case passes its own Explain constant to ExcelFun, and the user's
                ' arguments are placed into the four string slots by position rather than in
                ' written order.
                Case "excelcreate"
                    If n = 1 Then
                        ' Only param2 carries the user argument here; the other three slots stay
                        ' empty.
                        Dim param0 As String = ""
                        Dim param1 As String = ""
                        Dim param2 As String = arry(0)
                        Dim param3 As String = ""
                        Const Explain As Byte = 0
                        ExcelFun(param0, param1, param2, param3, Explain)
                    Else
                        DispContant("ExcelCreate只接受1个参数.", False)
                    End If
                Case "excelclose"
                    If n = 1 Then
                        Dim param0 As String = ""
                        Dim param1 As String = ""
                        Dim param2 As String = ""
                        ' Unlike excelcreate, the single argument goes into param3, the same slot
                        ' the write commands use for their first argument.
                        Dim param3 As String = arry(0)
                        Const Explain As Byte = 1
                        ExcelFun(param0, param1, param2, param3, Explain)
                    Else
                        DispContant("ExcelClose只接受1个参数.", False)
                    End If
                ' The three write commands share one mapping: arry(0) to param3, arry(1) to
                ' param2, arry(2) to param0 and arry(3) to param1, with "1" filling whichever of
                ' param0 and param1 was omitted. For example, n = 3 with arguments a, b, c yields
                ' param0 = c, param1 = "1", param2 = b, param3 = a.
                Case "excelwriterowstr"
                    Select Case n
                        Case 2
                            ' With only two arguments, both position slots default to "1".
                            Dim param0 As String = "1"
                            Dim param1 As String = "1"
                            Dim param2 As String = arry(1)
                            Dim param3 As String = arry(0)
                            Const Explain As Byte = 3
                            ExcelFun(param0, param1, param2, param3, Explain)
                        Case 3
                            Dim param0 As String = arry(2)
                            Dim param1 As String = "1"
                            Dim param2 As String = arry(1)
                            Dim param3 As String = arry(0)
                            Const Explain As Byte = 3
                            ExcelFun(param0, param1, param2, param3, Explain)
                        Case 4
                            Dim param0 As String = arry(2)
                            ' The fourth argument goes into param1, which sits ahead of the second
                            ' argument's slot, so written order and slot order differ.
                            Dim param1 As String = arry(3)
                            Dim param2 As String = arry(1)
                            Dim param3 As String = arry(0)
                            Const Explain As Byte = 3
                            ExcelFun(param0, param1, param2, param3, Explain)
                        Case Else
                            DispContant("ExcelWriteRowStr只接受2-4个参数.", False)
                    End Select
                ' Same slot mapping and "1" defaults as excelwriterowstr; only the Explain
                ' constant differs.
                Case "excelwritecolstr"
                    Select Case n
                        Case 2
                            Dim param0 As String = "1"
                            Dim param1 As String = "1"
                            Dim param2 As String = arry(1)
                            Dim param3 As String = arry(0)
                            Const Explain As Byte = 4
                            ExcelFun(param0, param1, param2, param3, Explain)
                        Case 3
                            Dim param0 As String = arry(2)
                            Dim param1 As String = "1"
                            Dim param2 As String = arry(1)
                            Dim param3 As String = arry(0)
                            Const Explain As Byte = 4
                            ExcelFun(param0, param1, param2, param3, Explain)
                        Case 4
                            Dim param0 As String = arry(2)
                            Dim param1 As String = arry(3)
                            Dim param2 As String = arry(1)
                            Dim param3 As String = arry(0)
                            Const Explain As Byte = 4
                            ExcelFun(param0, param1, param2, param3, Explain)
                        Case Else
                            DispContant("ExcelWriteColStr只接受2-4个参数.", False)
                    End Select
                ' Again the same mapping and defaults; the Explain constant is the only change
                ' from the row and column writers.
                Case "excelwritematrix"
                    Select Case n
                        Case 2
                            Dim param0 As String = "1"
                            Dim param1 As String = "1"
                            Dim param2 As String = arry(1)
                            Dim param3 As String = arry(0)
                            Const Explain As Byte = 2
                            ExcelFun(param0, param1, param2, param3, Explain)
                        Case 3
                            Dim param0 As String = arry(2)
                            Dim param1 As String = "1"
                            Dim param2 As String = arry(1)
                            Dim param3 As String = arry(0)
                            Const Explain As Byte = 2
                            ExcelFun(param0, param1, param2, param3, Explain)
                        Case 4
                            Dim param0 As String = arry(2)
                            Dim param1 As String = arry(3)
                            Dim param2 As String = arry(1)
                            Dim param3 As String = arry(0)
                            Const Explain As Byte = 2
                            ExcelFun(param0, param1, param2, param3, Explain)
                        Case Else
                            DispContant("ExcelWriteMatrix只接受2-4个参数.", False)
                    End Select
                ' Marks the name as unhandled for the caller instead of reporting an error here.
                Case Else
                    IsRun = True
            End Select
        ElseIf comment.StartsWith("express") Then
            Select Case comment
                Case "expresscaly"
                    If n = 2 Then
                        ' Exactly two arguments, passed in written order.
                        ES_CalExpress(arry(0), arry(1))
                    Else
                        DispContant("ExpressCalY 只接受2个参数.", False)
                    End If
                Case "expresscreatesearcher"
                    ' Accepts only the shape of one argument whose text is empty, so a single
                    ' non-empty argument is rejected even though n is 1.
                    If n = 1 And arry(0) = "" Then
                        ES_CreateExpressSearch()
                    Else
                        DispContant("ExpressCreateSearcher不接受参数.", False)
                    End If
                Case "expressrun"
                    If n = 1 Then
                        ' A missing second argument is passed as an empty string, so both branches
                        ' make the same two-argument ES_Run call.
                        ES_Run(arry(0), "")
                    ElseIf n = 2 Then
                        ES_Run(arry(0), arry(1))
                    Else
                        DispContant("ExpressRun只接受1-2个参数.", False)
                    End If
                Case "expressstop"
                    If n = 1 Then
                        ' The four ES_Fun cases take the same single argument and are told apart
                        ' here only by the integer passed as the second parameter, 1 through 4.
                        ES_Fun(arry(0), 1)
                    Else
                        DispContant("ExpressStop只接受1个参数.", False)
                    End If
                Case "expressisrun"
                    If n = 1 Then
                        ES_Fun(arry(0), 2)
                    Else
                        DispContant("ExpressIsRun只接受1个参数.", False)
                    End If
                Case "expressgetsquarederror"
                    If n = 1 Then
                        ES_Fun(arry(0), 3)
                    Else
                        DispContant("ExpressGetSquaredError只接受1个参数.", False)
                    End If
                Case "expressgetformula"
                    If n = 1 Then
                        ES_Fun(arry(0), 4)
                    Else
                        DispContant("ExpressGetFormula只接受1个参数.", False)
                    End If
                Case "expresssetcondition"
                    If n = 4 Then
                        ' The fifth argument is optional and is replaced by an empty string when n
                        ' is 4.
                        ES_SetCondition(arry(0), arry(1), arry(2), arry(3), "")
                    ElseIf n = 5 Then
                        ES_SetCondition(arry(0), arry(1), arry(2), arry(3), arry(4))
                    Else
                        DispContant("ExpressSetCondition只接受4-5个参数.", False)
                    End If
                Case "expresssetdata"
                    If n = 3 Then
                        ' The fourth argument is optional and is replaced by an empty string when
                        ' n is 3.
                        ES_SetData(arry(0), arry(1), arry(2), "")
                    ElseIf n = 4 Then
                        ES_SetData(arry(0), arry(1), arry(2), arry(3))
                    Else
                        DispContant("ExpressSetData只接受3-4个参数.", False)
                    End If
                Case Else
                    ' Unmatched "express" names are returned to the caller the same way as
                    ' unmatched "excel" names.
                    IsRun = True
            End Select
        Else
            ' General group: exact names that carry neither the "excel" nor the "express" prefix.
            Select Case comment
                Case "eig"
                    If n = 1 Then
                        EigFun(arry(0))
                    Else
                        DispContant("Eig只接受1个参数.", False)
                    End If
                Case "erf"
                    If n = 1 Then
                        ' erf, exp, expsign, elliptick and erfc all go through MathCalculate with
                        ' one argument and differ only in the APIFunType_E value passed.
                        MathCalculate(arry(0), APIFunType_E.Erf_E)
                    Else
                        DispContant("误差函数erf只接受1个参数.", False)
                    End If
                Case "exp"
                    If n = 1 Then
                        MathCalculate(arry(0), APIFunType_E.Exp_E)
                    Else
                        DispContant("Exp只接受1个参数.", False)
                    End If
                Case "expsign"
                    If n = 1 Then
                        MathCalculate(arry(0), APIFunType_E.ExpSign_E)
                    Else
                        DispContant("ExpSign只接受1个参数.", False)
                    End If
                Case "expintegral"
                    If n = 1 Then
                        MathCalculate(arry(0), APIFunType_E.ExpIntegral_E)
                    ElseIf n = 2 Then
                        twoParamFun2(arry(0), arry(1), APIFunType_E.ExpIntegralP_E)
                    Else
                        DispContant("ExpIntegral只接受1-2个参数.", False)
                    End If
                Case "elliptick"
                    If n = 1 Then
                        MathCalculate(arry(0), APIFunType_E.EllipticK_E)
                    Else
                        DispContant("EllipticK只接受1个参数.", False)
                    End If
                Case "ellipticf"
                    If n = 1 Then
                        ' With one argument, the second is passed as an empty string, so both
                        ' counts reach the same twoParamFun2 call with the same enum value;
                        ' elliptice below follows the same pattern.
                        twoParamFun2(arry(0), "", APIFunType_E.EllipticF_E)
                    ElseIf n = 2 Then
                        twoParamFun2(arry(0), arry(1), APIFunType_E.EllipticF_E)
                    Else
                        DispContant("EllipticF只接受1-2个参数.", False)
                    End If
                Case "elliptice"
                    If n = 1 Then
                        twoParamFun2(arry(0), "", APIFunType_E.EllipticE_E)
                    ElseIf n = 2 Then
                        twoParamFun2(arry(0), arry(1), APIFunType_E.EllipticE_E)
                    Else
                        DispContant("EllipticE只接受1-2个参数.", False)
                    End If
                Case "ellipticpi"
                    If n = 2 Then
                        ' Two arguments go to twoParamFun2. Three pass the whole array to
                        ' mulVarFun with an expected count of 3. Both paths use EllipticPI_E.
                        twoParamFun2(arry(0), arry(1), APIFunType_E.EllipticPI_E)
                    ElseIf n = 3 Then
                        mulVarFun(arry, 3, APIFunType_E.EllipticPI_E)
                    Else
                        DispContant("EllipticPI只接受2-3个参数.", False)
                    End If
                Case "ellipticrf"
                    ' The elliptic R-form and Bulirsch cases do no count check of their own. Each
                    ' hands the full argument array and a fixed count (2, 3 or 4 per name, as
                    ' written) to mulVarFun, and n is not passed on.
                    mulVarFun(arry, 3, APIFunType_E.EllipticRF_E)
                Case "ellipticrc"
                    mulVarFun(arry, 2, APIFunType_E.EllipticRC_E)
                Case "ellipticrj"
                    mulVarFun(arry, 4, APIFunType_E.EllipticRJ_E)
                Case "ellipticre"
                    mulVarFun(arry, 2, APIFunType_E.EllipticRE_E)
                Case "ellipticrk"
                    mulVarFun(arry, 2, APIFunType_E.EllipticRK_E)
                Case "ellipticrm"
                    mulVarFun(arry, 3, APIFunType_E.EllipticRM_E)
                Case "ellipticrd"
                    mulVarFun(arry, 3, APIFunType_E.EllipticRD_E)
                Case "ellipticrg"
                    mulVarFun(arry, 3, APIFunType_E.EllipticRG_E)
                Case "ellipticbulirschel1"
                    mulVarFun(arry, 2, APIFunType_E.BulirschEl1_E)
                Case "ellipticbulirschel2"
                    mulVarFun(arry, 4, APIFunType_E.BulirschEl2_E)
                Case "ellipticbulirschel3"
                    mulVarFun(arry, 3, APIFunType_E.BulirschEl3_E)
                Case "ellipticbulirschcel"
                    mulVarFun(arry, 4, APIFunType_E.BulirschCel_E)
                Case "evd"
                    If n = 1 Then
                        ' Evd and ExpM both use OneVarFun1 and are told apart only by the integer
                        ' passed, 30 or 33.
                        OneVarFun1(arry(0), 30)
                    Else
                        DispContant("Evd只接受1个参数", False)
                    End If
                Case "expm"
                    If n = 1 Then
                        OneVarFun1(arry(0), 33)
                    Else
                        DispContant("ExpM只接受1个参数.", False)
                    End If
                Case "erfc"
                    If n = 1 Then
                        MathCalculate(arry(0), APIFunType_E.Erfc_E)
                    Else
                        DispContant("误差函数erfc只接受1个参数.", False)
                    End If
                Case "erfi"
                    If n = 1 Then
                        ' Unlike erf and erfc, erfi goes through OneParamFun rather than
                        ' MathCalculate.
                        OneParamFun(arry(0), APIFunType_E.Erfi_E)
                    Else
                        DispContant("误差函数erfi只接受1个参数.", False)
                    End If
                Case "expfitga"
                    ' Arguments are passed positionally and the remaining slots up to twelve are
                    ' filled with empty strings. For n = 4 the call is ExpFitGA(arry(0), arry(1),
                    ' arry(2), arry(3)) followed by eight empty strings. Counts below 2 or above
                    ' 12 get the message.
                    Select Case n
                        Case 2
                            ExpFitGA(arry(0), arry(1), "", "", "", "", "", "", "", "", "", "")
                        Case 3
                            ExpFitGA(arry(0), arry(1), arry(2), "", "", "", "", "", "", "", "", "")
                        Case 4
                            ExpFitGA(arry(0), arry(1), arry(2), arry(3), "", "", "", "", "", "", "", "")
                        Case 5
                            ExpFitGA(arry(0), arry(1), arry(2), arry(3), arry(4), "", "", "", "", "", "", "")
                        Case 6
                            ExpFitGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "", "", "", "", "", "")
                        Case 7
                            ExpFitGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "", "", "", "", "")
                        Case 8
                            ExpFitGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), "", "", "", "")
                        Case 9
                            ExpFitGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), "", "", "")
                        Case 10
                            ExpFitGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), "", "")
                        Case 11
                            ExpFitGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), "")
                        Case 12
                            ExpFitGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11))
                        Case Else
                            DispContant("误ExpFitGA函数只接受2-12个参数.", False)
                    End Select
                Case "ellipsefit"
                    If n = 2 Then
                        ' The fit, norm and parameter cases each require one exact count and pass
                        ' the arguments through in written order.
                        EllipseFit(arry(0), arry(1))
                    Else
                        DispContant("EllipseFit函数只接受2个参数.", False)
                    End If
                Case "ellipsoidfit"
                    If n = 3 Then
                        EllipsoidFit(arry(0), arry(1), arry(2))
                    Else
                        DispContant("EllipsoidFit函数只接受3个参数.", False)
                    End If
                Case "ellipsenorm"
                    If n = 1 Then
                        EllipseNorm(arry(0))
                    Else
                        DispContant("EllipseNorm函数只接受1个参数.", False)
                    End If
                Case "ellipsoidnorm"
                    If n = 1 Then
                        EllipsoidNorm(arry(0))
                    Else
                        DispContant("EllipsoidNorm函数只接受1个参数.", False)
                    End If
                Case "ellipseparam"
                    If n = 2 Then
                        EllipseParam(arry(0), arry(1))
                    Else
                        DispContant("EllipseParam函数只接受2个参数.", False)
                    End If
                Case "ellipsoidparam"
                    If n = 3 Then
                        EllipsoidParam(arry(0), arry(1), arry(2))
                    Else
                        DispContant("EllipsoidParam函数只接受3个参数.", False)
                    End If
                Case "eulersum"
                    If n = 1 Then
                        ' EulerSum and EulerSum2 share one worker; the Boolean argument, False or
                        ' True, is the only difference between them.
                        EulerSum(arry(0), False)
                    Else
                        DispContant("EulerSum函数只接受1个参数.", False)
                    End If
                Case "eulersum2"
                    If n = 1 Then
                        EulerSum(arry(0), True)
                    Else
                        DispContant("EulerSum2函数只接受1个参数.", False)
                    End If
                Case "eye"
                    ' A missing second argument becomes an empty string, and the third parameter
                    ' is the constant 1 in both branches.
                    Select Case n
                        Case 1
                            Eye(arry(0), "", 1)
                        Case 2
                            Eye(arry(0), arry(1), 1)
                        Case Else
                            DispContant("Eye函数只接受2个参数.", False)
                    End Select
                Case Else
                    ' Last fallback: any unmatched name outside the "excel" and "express" prefixes
                    ' is also returned to the caller through IsRun.
                    IsRun = True
            End Select 'select end
        End If
    End Sub
End Class
