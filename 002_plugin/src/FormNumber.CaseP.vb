' Routes a command name to the routine that carries it out, after checking how many arguments came
' with it; every name it knows begins with "p". Case_p tests prefixes first: names starting with
' "poly" are matched against the polynomial group, names starting with "pdf" against the PDF
' group, and every other name against the plot, matrix, tax, piecewise-polynomial and
' peak-vibration names. A matched name either forwards chosen elements of arry, padded with
' literal defaults, to a worker routine on this form, or shows a count message through DispContant
' with False. When a group has no label for the name, it sets the caller's IsRun flag to True and
' does nothing else.
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' All parameters are ByRef. Most branches compare n, and a few compare arry.Length. Branches
    ''' that check n still index arry directly, so arry must hold at least n elements or the index
    ''' throws. context is read only by the PluralRun branch. e is forwarded to the plotting calls
    ''' and written only in the mind-map branch. IsRun is only ever set to True here and is never
    ''' cleared, so a True left over from an earlier call stays True. The PlotLog branches can
    ''' resize the caller's array.
    ''' </summary>
    Private Sub Case_p(ByRef comment As String, ByRef arry() As String, ByRef n As Integer, ByRef context As String, ByRef IsRun As Boolean, ByRef e As System.Windows.Forms.KeyEventArgs)
        ' The "poly" test runs before the others, so an unlisted name with that prefix, for
        ' example "polyx", sets IsRun in this group and is never tried against the later groups.
        ' The pointisinpoly label lives in the last group because its name does not start with
        ' "poly".
        If comment.StartsWith("poly") Then
                            Select Case comment '字符串判断

                                '-------------------------多项式-----------------------------------------------------------------------------------
                                Case Is = "polyfit"
                                    ' Two arguments send an empty string as the third PolyFit_Call
                                    ' argument, and three send arry(2). Any other count only shows
                                    ' the message, and nothing is called.
                                    Select Case n
                                        Case 2 : PolyFit_Call(arry(0), arry(1), "")
                                        Case 3 : PolyFit_Call(arry(0), arry(1), arry(2))
                                        Case Else : DispContant("PolyFit函数只接受2-3个参数", False)
                                    End Select
                                ' This Select has no Case Else, so a count other than 1 or 2 calls
                                ' nothing, shows no message and leaves IsRun as it was.
                                Case "polyeig"
                                    Select Case n
                                        ' With one argument, the literal "x" fills the second
                                        ' Polyeig argument. With two, arry(1) fills it. Both pass
                                        ' Names(0) last.
                                        Case 1 : Polyeig(arry(0), "x", Names(0))
                                        Case 2 : Polyeig(arry(0), arry(1), Names(0))
                                    End Select
                                ' The polyroot and polyroots labels make identical PolyRoots calls
                                ' and differ only in their message text. polyroots2 below differs
                                ' only in passing True as the third argument. In each of them one
                                ' argument puts "x" in the second slot.
                                Case "polyroot"
                                    Select Case n
                                        Case 1 : PolyRoots(arry(0), "x", False, Names(0))
                                        Case 2 : PolyRoots(arry(0), arry(1), False, Names(0))
                                        Case Else : DispContant("PolyRoot函数只接收1-2个参数.", False)
                                    End Select
                                Case "polyroots"
                                    Select Case n
                                        Case 1 : PolyRoots(arry(0), "x", False, Names(0))
                                        Case 2 : PolyRoots(arry(0), arry(1), False, Names(0))
                                        Case Else : DispContant("PolyRoots函数只接受1-2个参数", False)
                                    End Select
                                Case "polyroots2"
                                    Select Case n
                                        Case 1 : PolyRoots(arry(0), "x", True, Names(0))
                                        Case 2 : PolyRoots(arry(0), arry(1), True, Names(0))
                                        Case Else : DispContant("PolyRoots2函数只接受1-2个参数", False)
                                    End Select
                                ' Only exactly two arguments reach PolyValue. Unlike most calls in
                                ' this group, it gets no Names(0).
                                Case "polyvalue"
                                    Select Case n
                                        Case 2 : PolyValue(arry(0), arry(1))
                                        Case Else : DispContant("PolyValue函数只接收2个参数", False)
                                    End Select
                                ' With three arguments, "x" goes in the second Fit slot and "4" in
                                ' the fifth. With four, arry(3) replaces the "4". With five,
                                ' arry(4) moves to the second slot while arry(3) stays fifth. For
                                ' example, (p, a, b, c, t) becomes Fit(p, t, a, b, c, Names(0)).
                                Case "polyapp"
                                    Select Case n
                                        Case 3 : Fit(arry(0), "x", arry(1), arry(2), "4", Names(0))
                                        Case 4 : Fit(arry(0), "x", arry(1), arry(2), arry(3), Names(0))
                                        Case 5 : Fit(arry(0), arry(4), arry(1), arry(2), arry(3), Names(0))
                                        Case Else : DispContant("PolyApp只接受3-5个参数", False)
                                    End Select
                                ' The same PolyPoint routine serves pointisinpoly in the last
                                ' group. Here it gets an empty second argument and mode 0;
                                ' pointisinpoly passes arry(1) and mode 1.
                                Case "polyisok"
                                    Select Case n
                                        Case 1 : PolyPoint(arry(0), "", 0, Names(0))
                                        Case Else : DispContant("PolyIsOK只接受1个参数", False)
                                    End Select
                                ' The two-operand operations share PolyRun and are told apart by
                                ' the third argument: polyadd 1, polysub 2, polymul 3, polydiv 4,
                                ' polymod 5 and polyfactors 6. Each needs exactly two arguments.
                                Case "polyadd"
                                    Select Case n
                                        Case 2 : PolyRun(arry(0), arry(1), 1, Names(0))
                                        Case Else : DispContant("PolyAdd只接受2个参数", False)
                                    End Select
                                Case "polysub"
                                    Select Case n
                                        Case 2 : PolyRun(arry(0), arry(1), 2, Names(0))
                                        Case Else : DispContant("PolySub只接受2个参数", False)
                                    End Select
                                ' PolyGet takes a family code as a string in its third argument.
                                ' The codes passed here are chebyshevt "3", fibonacci "6", pell
                                ' "11", rook "12", laguerre "1", legendre "2", euler "13", bell
                                ' "20", touchard "10", lucas "8", hermite "4", spread "9",
                                ' chebyshevu "5", bernoulli "7" and bessel "21". One argument
                                ' leaves the second PolyGet argument empty.
                                Case "polychebyshevt"
                                    Select Case n
                                        Case 1 : PolyGet(arry(0), "", "3", Names(0))
                                        Case 2 : PolyGet(arry(0), arry(1), "3", Names(0))
                                        Case Else : DispContant("PolyChebyshevT函数只接受1-2个参数", False)
                                    End Select
                                ' The PolyGet2 families need two or three arguments and are told
                                ' apart by the final integer: laguerre2 -1, gegenbauer 1, dicksond
                                ' 2 and dicksone 3. Two arguments pass an empty string as the
                                ' third argument.
                                Case "polylaguerre2" '广义拉盖尔多项式
                                    Select Case n
                                        Case 2 : PolyGet2(arry(0), arry(1), "", Names(0), -1)
                                        Case 3 : PolyGet2(arry(0), arry(1), arry(2), Names(0), -1)
                                        Case Else : DispContant("广义拉盖尔多项式函数PolyLaguerre2函数只接受2-3个参数", False)
                                    End Select
                                Case "polygegenbauer"
                                    Select Case n
                                        Case 2 : PolyGet2(arry(0), arry(1), "", Names(0), 1)
                                        Case 3 : PolyGet2(arry(0), arry(1), arry(2), Names(0), 1)
                                        Case Else : DispContant("PolyGegenbauer函数只接受2-3个参数", False)
                                    End Select
                                Case "polydicksond"
                                    Select Case n
                                        Case 2 : PolyGet2(arry(0), arry(1), "", Names(0), 2)
                                        Case 3 : PolyGet2(arry(0), arry(1), arry(2), Names(0), 2)
                                        Case Else : DispContant("PolyDicksonD函数只接受2-3个参数", False)
                                    End Select
                                Case "polydicksone"
                                    Select Case n
                                        Case 2 : PolyGet2(arry(0), arry(1), "", Names(0), 3)
                                        Case 3 : PolyGet2(arry(0), arry(1), arry(2), Names(0), 3)
                                        Case Else : DispContant("PolyDicksonE函数只接受2-3个参数", False)
                                    End Select
                                Case "polyfibonacci"
                                    Select Case n
                                        Case 1 : PolyGet(arry(0), "", "6", Names(0))
                                        Case 2 : PolyGet(arry(0), arry(1), "6", Names(0))
                                        Case Else : DispContant("PolyFibonacci函数只接受1-2个参数", False)
                                    End Select
                                Case "polypell"
                                    Select Case n
                                        Case 1 : PolyGet(arry(0), "", "11", Names(0))
                                        Case 2 : PolyGet(arry(0), arry(1), "11", Names(0))
                                        Case Else : DispContant("PolyPell函数只接受1-2个参数", False)
                                    End Select
                                Case "polyrook"
                                    Select Case n
                                        Case 1 : PolyGet(arry(0), "", "12", Names(0))
                                        Case 2 : PolyGet(arry(0), arry(1), "12", Names(0))
                                        Case Else : DispContant("PolyRook函数只接受1-2个参数", False)
                                    End Select
                                ' Only the one-argument form uses PolyGet with code "1". Two
                                ' arguments take a different PolyRun call that gets a
                                ' ModuleFun.CalFunType_E value and no Names(0). polylegendre and
                                ' polyhermite below follow the same split.
                                Case "polylaguerre"
                                    Select Case n
                                        Case 1 : PolyGet(arry(0), "", "1", Names(0)) '拉盖尔
                                        Case 2 : PolyRun(arry(0), arry(1), ModuleFun.CalFunType_E.PolyLaguerre_E)
                                        Case Else : DispContant("PolyLaguerre函数只接受1-2个参数", False)
                                    End Select
                                ' One argument gives PolyGet with code "2". Two give PolyRun with
                                ' the PolyLegendre_E value, which carries no Names(0).
                                Case "polylegendre"
                                    Select Case n
                                        Case 1 : PolyGet(arry(0), "", "2", Names(0))
                                        Case 2 : PolyRun(arry(0), arry(1), ModuleFun.CalFunType_E.PolyLegendre_E)
                                        Case Else : DispContant("PolyLegendre函数只接受1-2个参数", False)
                                    End Select
                                Case "polyeuler"
                                    Select Case n
                                        Case 1 : PolyGet(arry(0), "", "13", Names(0))
                                        Case 2 : PolyGet(arry(0), arry(1), "13", Names(0))
                                        Case Else : DispContant("PolyEuler函数只接受1-2个参数", False)
                                    End Select
                                Case "polybell"
                                    Select Case n
                                        Case 1 : PolyGet(arry(0), "", "20", Names(0))
                                        Case 2 : PolyGet(arry(0), arry(1), "20", Names(0))
                                        Case Else : DispContant("PolyBell函数只接受1-2个参数", False)
                                    End Select
                                Case "polytouchard"
                                    Select Case n
                                        Case 1 : PolyGet(arry(0), "", "10", Names(0))
                                        Case 2 : PolyGet(arry(0), arry(1), "10", Names(0))
                                        Case Else : DispContant("PolyTouchard函数只接受1-2个参数", False)
                                    End Select
                                Case "polylucas"
                                    Select Case n
                                        Case 1 : PolyGet(arry(0), "", "8", Names(0))
                                        Case 2 : PolyGet(arry(0), arry(1), "8", Names(0))
                                        Case Else : DispContant("PolyLucas函数只接受1-2个参数", False)
                                    End Select
                                ' One argument gives PolyGet with code "4". Two give PolyRun with
                                ' the PolyHermite_E value.
                                Case "polyhermite"
                                    Select Case n
                                        Case 1 : PolyGet(arry(0), "", "4", Names(0))
                                        Case 2 : PolyRun(arry(0), arry(1), ModuleFun.CalFunType_E.PolyHermite_E)
                                        Case Else : DispContant("PolyHermite函数只接受1-2个参数", False)
                                    End Select
                                Case "polyspread"
                                    Select Case n
                                        Case 1 : PolyGet(arry(0), "", "9", Names(0))
                                        Case 2 : PolyGet(arry(0), arry(1), "9", Names(0))
                                        Case Else : DispContant("PolySpread函数只接受1-2个参数", False)
                                    End Select
                                Case "polychebyshevu"
                                    Select Case n
                                        Case 1 : PolyGet(arry(0), "", "5", Names(0))
                                        Case 2 : PolyGet(arry(0), arry(1), "5", Names(0))
                                        Case Else : DispContant("PolyChebyshevU函数只接受1-2个参数", False)
                                    End Select
                                Case "polybernoulli"
                                    Select Case n
                                        Case 1 : PolyGet(arry(0), "", "7", Names(0))
                                        Case 2 : PolyGet(arry(0), arry(1), "7", Names(0))
                                        Case Else : DispContant("PolyBernoulli函数只接受1-2个参数", False)
                                    End Select
                                Case "polybessel"
                                    Select Case n
                                        Case 1 : PolyGet(arry(0), "", "21", Names(0))
                                        Case 2 : PolyGet(arry(0), arry(1), "21", Names(0))
                                        Case Else : DispContant("PolyBessel函数只接受1-2个参数", False)
                                    End Select

                                Case "polymul"
                                    Select Case n
                                        Case 2 : PolyRun(arry(0), arry(1), 3, Names(0))
                                        Case Else : DispContant("polymul函数接受2个参数", False)
                                    End Select
                                Case "polydiv"
                                    Select Case n
                                        Case 2 : PolyRun(arry(0), arry(1), 4, Names(0))
                                        Case Else : DispContant("polydiv函数接受2个参数", False)
                                    End Select
                                Case "polymod"
                                    Select Case n
                                        Case 2 : PolyRun(arry(0), arry(1), 5, Names(0))
                                        Case Else : DispContant("polymod函数接受2个参数", False)
                                    End Select
                                Case "polyfactors"
                                    Select Case n
                                        Case 2 : PolyRun(arry(0), arry(1), 6, Names(0))
                                        Case Else : DispContant("polyfactors函数接受2个参数", False)
                                    End Select
                                ' With two arguments, "x" is put in the second PolySturm_ slot and
                                ' arry(1) is moved to the third. With three, the arguments keep
                                ' their order.
                                Case "polysturm"
                                    Select Case n
                                        Case 2 : PolySturm_(arry(0), "x", arry(1), Names(0))
                                        Case 3 : PolySturm_(arry(0), arry(1), arry(2), Names(0))
                                        Case Else : DispContant("polysturm函数接受2-3个参数", False)
                                    End Select
                                ' A single argument passes the literal "4" as the second
                                ' PolyCreate argument. A second argument replaces it.
                                Case "polycreate"
                                    Select Case n
                                        Case 1 : PolyCreate(arry(0), "4", Names(0))
                                        Case 2 : PolyCreate(arry(0), arry(1), Names(0))
                                        Case Else : DispContant("polycreate函数接受1-2个参数", False)
                                    End Select
                                ' As with polyeig and polyroots, a missing second argument is
                                ' filled with "x". Here there is a Case Else, so other counts show
                                ' the message.
                                Case "polymatrix"
                                    Select Case n
                                        Case 1 : PolySymToMatrix(arry(0), "x", Names(0))
                                        Case 2 : PolySymToMatrix(arry(0), arry(1), Names(0))
                                        Case Else : DispContant("PolySymToMatrix函数只接受1-2个参数", False)
                                    End Select
                                ' This is routed through the generic one-parameter caller with a
                                ' ModuleFun2.APIFunType_E value instead of a dedicated routine.
                                Case "polylogarithm2"
                                    Select Case n
                                        Case 1 : OneParamFun(arry(0), ModuleFun2.APIFunType_E.PolyLogarithm2_E)
                                        Case Else : DispContant("PolyLogarithm2只接受1个参数", False)
                                    End Select
                                ' polygamma passes the whole arry together with the literal count
                                ' 2, not single elements, and accepts only n = 2.
                                Case "polygamma"
                                    Select Case n
                                        Case 2 : mulVarFun(arry, 2, ModuleFun2.APIFunType_E.PolyGamma_E)
                                        Case Else : DispContant("函数PolyGamma只接受2个参数.", False)
                                    End Select
                                ' This is reached for any "poly"-prefixed name with no label
                                ' above. No message is shown, so reporting is left to the caller
                                ' that reads IsRun.
                                Case Else
                                    IsRun = True '条件成立，执行后续代码
                            End Select
        ElseIf comment.StartsWith("pdf") Then
                            ' This group is reached only when the name starts with "pdf" and not
                            ' with "poly". Each label fixes an exact count or a short range.
                            Select Case comment
                                Case "pdfremove"
                                    Select Case n
                                        ' Exactly three arguments reach RemovePDF, and they are
                                        ' passed in order.
                                        Case 3 : RemovePDF(arry(0), arry(1), arry(2))
                                        Case Else : DispContant("PDFRemove函数只接受3个参数", False)
                                    End Select
                                Case "pdfinsert"
                                    Select Case n
                                        ' InsertPDF needs exactly four arguments, and they are
                                        ' passed in order.
                                        Case 4 : InsertPDF(arry(0), arry(1), arry(2), arry(3))
                                        Case Else : DispContant("PDFInsert函数只接受4个参数", False)
                                    End Select
                                Case "pdfextract"
                                    Select Case n
                                        ' Three arguments send an empty fourth argument to
                                        ' ExtractPDFInRange. Four send arry(3).
                                        Case 3 : ExtractPDFInRange(arry(0), arry(1), arry(2), "")
                                        Case 4 : ExtractPDFInRange(arry(0), arry(1), arry(2), arry(3))
                                        Case Else : DispContant("PDFExtract函数只接受3-4个参数", False)
                                    End Select
                                Case "pdfpagenum"
                                    Select Case n
                                        Case 1 : GetPDFPageNum(arry(0))
                                        Case Else : DispContant("PDFPageNum函数只接受1个参数", False)
                                    End Select
                                Case "pdfcreatebyimages"
                                    Select Case n
                                        ' One argument passes an empty second argument to
                                        ' SaveImageToPDF.
                                        Case 1 : SaveImageToPDF(arry(0), "")
                                        Case 2 : SaveImageToPDF(arry(0), arry(1))
                                        Case Else : DispContant("PDFCreateByImages函数只接受1-2个参数", False)
                                    End Select
                                Case Else
                                    ' An unknown "pdf" name sets IsRun and is not tried against
                                    ' the final group.
                                    IsRun = True
                            End Select
        Else
                            ' Every name that starts with neither prefix lands here, including
                            ' names this method does not know. Those fall through to the final
                            ' Case Else.
                            Select Case comment
                                ' plot3 has no count check and forwards the whole array with mode
                                ' 0. plotpoint3d uses the same Plot3D with -1.
                                Case "plot3"
                                    Plot3D(arry, 0, e)
                                Case "plotyy"
                                    ' Four or more arguments go to PlotYY with the whole array.
                                    ' Any count from 0 to 3 gets the message.
                                    If n < 4 Then
                                        DispContant("PlotYY函数接受参数不能少于4个", False)
                                    Else
                                        PlotYY(arry, e)
                                    End If
                                Case "plot"
                                    ' An even count reaches Plot, and so does n = 0 because 0 Mod
                                    ' 2 is 0. Here Plot gets False as the second argument;
                                    ' plotpoint2d passes True.
                                    If n Mod 2 <> 0 Then
                                        DispContant("Plot函数接受2n个参数", False)
                                    Else
                                        Plot(arry, False, e)
                                    End If
                                Case "plotfft"
                                    Select Case n
                                        ' One argument passes the literal "1024" as the second
                                        ' PlotFFT argument.
                                        Case 1 : PlotFFT(arry(0), "1024", e)
                                        Case 2 : PlotFFT(arry(0), arry(1), e)
                                        Case Else : DispContant("PlotFFT函数接受1-2个参数", False)
                                    End Select
                                Case "plotpolar"
                                    ' Odd counts are rejected, so 1 and 3 show the message while
                                    ' 0, 2 and 4 reach PlotPolar. The n = 1 test is already
                                    ' covered by the odd test.
                                    If n Mod 2 <> 0 Or n = 1 Then
                                        DispContant("PlotPolar参数个数有误", False)
                                    Else
                                        PlotPolar(arry, e)
                                    End If
                                Case "plotmulimage"
                                    ' This label checks arry.Length rather than n. An empty array
                                    ' has length 0, which is even, so it reaches PlotMulPic.
                                    If arry.Length Mod 2 <> 0 Then
                                        DispContant("PlotMulImage函数接受2n个参数", False)
                                    Else
                                        PlotMulPic(arry, False, e)
                                    End If
                                Case "plotcylindpoints"
                                    ' Neither plotcylindpoints label checks the count. They share
                                    ' PlotCylindPoints and differ only in the Boolean: False here,
                                    ' True for plotcylindpoints2.
                                    PlotCylindPoints(arry, False)
                                Case "plotcylindpoints2"
                                    PlotCylindPoints(arry, True)
                                Case "ploty"
                                    ' Arrays of length 0 or 1 get the message. Length 2 or more
                                    ' reaches PlotY.
                                    If arry.Length < 2 Then
                                        DispContant("PlotY函数接受2个以上的参数", False)
                                    Else
                                        PlotY(arry, e)
                                    End If
                                Case "plotbar"
                                    ' Arrays of length 0 to 8 reach PlotBar, and an empty array
                                    ' gets through as well. Length 9 or more shows the message.
                                    If arry.Length < 9 Then
                                        PlotBar(arry, e)
                                    Else
                                        DispContant("PlotBar只接收1-8个参数", False)
                                    End If
                                Case "plotarea"
                                    ' Lengths 0 through 8 reach PlotArea; 9 or more get the
                                    ' message.
                                    If arry.Length < 9 Then
                                        PlotArea(arry, e)
                                    Else
                                        DispContant("PlotArea只接收1-8个参数", False)
                                    End If
                                Case "plotmatrixtree"
                                    ' This label selects on arry.Length, not n. One element sends
                                    ' an empty second argument to PlotMatrixTree.
                                    Select Case arry.Length
                                        Case 1 : PlotMatrixTree(arry(0), "", e)
                                        Case 2 : PlotMatrixTree(arry(0), arry(1), e)
                                        Case Else : DispContant("PlotMatrixTree只接收1-2个参数", False)
                                    End Select
                                Case "plotlines2d"
                                    ' Only a length that leaves remainder 1 when divided by 3 is
                                    ' rejected. For example, 4 and 7 show the message, while 3, 5
                                    ' and 6 reach PlotLines2D.
                                    If arry.Length Mod 3 = 1 Then
                                        DispContant("PlotLines2D函数接受参数有误", False)
                                    Else
                                        PlotLines2D(arry, False, e)
                                    End If
                                Case "plotploygon2d"
                                    ' The polygon label uses the same length rule and the same
                                    ' routine as plotlines2d, but passes True instead of False.
                                    If arry.Length Mod 3 = 1 Then
                                        DispContant("PlotPloygon2D函数接受参数有误", False)
                                    Else
                                        PlotLines2D(arry, True, e)
                                    End If
                                Case "plotlog"
                                    ' Lengths 2 to 25 are accepted. VB's non-short-circuit And
                                    ' evaluates both comparisons, and that does no harm here.
                                    If arry.Length > 1 And arry.Length < 26 Then
                                        ' Growing the array to 25 elements lets the call below
                                        ' index up to arry(24) whatever the input length. The new
                                        ' slots hold Nothing. For example, a 3-element array keeps
                                        ' indices 0 to 2, and indices 3 to 24 become Nothing.
                                        ' Because arry is ByRef, the caller's array is resized
                                        ' too.
                                        ReDim Preserve arry(24)
                                        ' All 25 elements go to PlotLog with mode 0.
                                        PlotLog(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), arry(13), arry(14), arry(15), arry(16), arry(17), arry(18), arry(19), arry(20), arry(21), arry(22), arry(23), arry(24), 0)
                                    Else
                                        DispContant("PlotLog函数接受2-25个参数", False)
                                    End If
                                Case "plotlog2"
                                    ' plotlog2 accepts lengths 2 to 24. It resizes to 24 elements
                                    ' because the 25th PlotLog argument is fixed at an empty
                                    ' string and the final mode is 1.
                                    If arry.Length > 1 And arry.Length < 25 Then
                                        ReDim Preserve arry(23)
                                        PlotLog(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), arry(13), arry(14), arry(15), arry(16), arry(17), arry(18), arry(19), arry(20), arry(21), arry(22), arry(23), "", 1)
                                    Else
                                        DispContant("PlotLog函数接受2-24个参数", False)
                                    End If
                                Case "plotupdate"
                                    ' Exactly one argument is required, and any other count shows
                                    ' the message.
                                    If n <> 1 Then
                                        DispContant("PlotUpdate函数接受1个参数", False)
                                    Else
                                        plotUpdate(arry(0))
                                    End If
                                Case "pinv"
                                    Select Case n
                                        ' Pinv goes through the generic OneVarFun1 with the
                                        ' selector 17.
                                        Case 1 : OneVarFun1(arry(0), 17)
                                        Case Else : DispContant("Pinv函数接受1参数", False)
                                    End Select
                                Case "plotpoint2d"
                                    ' An even length reaches Plot with True, so an empty array
                                    ' passes. An odd length shows the message.
                                    If arry.Length Mod 2 = 0 Then
                                        Plot(arry, True, e)
                                    Else
                                        DispContant("PlotPoint2D函数接受2n个参数", False)
                                    End If
                                Case "plotpoint3d"
                                    ' A length that is a multiple of 3 reaches Plot3D with mode
                                    ' -1. For example, 6 passes, 0 passes, and 4 is rejected.
                                    If arry.Length Mod 3 = 0 Then
                                        Plot3D(arry, -1, e)
                                    Else
                                        DispContant("PlotPoint3D函数接受3n个参数", False)
                                    End If
                                Case "printtext"
                                    ' Only exactly one argument is rejected. Any other count,
                                    ' including 0, reaches PrintText with the whole array.
                                    If n <> 1 Then
                                        PrintText(arry)
                                    Else
                                        DispContant("PrintText函数接受2个以上参数", False)
                                    End If
                                Case "plotimplicit2"
                                    ' Missing trailing arguments are padded: the second with
                                    ' "-10", the third with "10", the fourth with "100" and slots
                                    ' five to ten with "". The 11th argument is "0" for one to
                                    ' three arguments but "" for four or more. The final 2 sets
                                    ' the mode, and plotimplicit3 passes 3.
                                    Select Case n
                                        Case 1 : ImplicitFunction(arry(0), "-10", "10", "100", "", "", "", "", "", "", "0", 2, e)
                                        Case 2 : ImplicitFunction(arry(0), arry(1), "10", "100", "", "", "", "", "", "", "0", 2, e)
                                        Case 3 : ImplicitFunction(arry(0), arry(1), arry(2), "100", "", "", "", "", "", "", "0", 2, e)
                                        Case 4 : ImplicitFunction(arry(0), arry(1), arry(2), arry(3), "", "", "", "", "", "", "", 2, e)
                                        Case 5 : ImplicitFunction(arry(0), arry(1), arry(2), arry(3), arry(4), "", "", "", "", "", "", 2, e)
                                        Case 6 : ImplicitFunction(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "", "", "", "", "", 2, e)
                                        Case 7 : ImplicitFunction(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "", "", "", "", 2, e)
                                        Case Else : DispContant("PlotImplicit2只接受1-7个参数", False)
                                    End Select
                                Case "plotimplicit3"
                                    ' Padding matches plotimplicit2 except that the fourth default
                                    ' is "25" instead of "100". The 11th argument stays "0" until
                                    ' an 11th input replaces it. Up to eleven arguments are
                                    ' accepted.
                                    Select Case n
                                        Case 1 : ImplicitFunction(arry(0), "-10", "10", "25", "", "", "", "", "", "", "0", 3, e)
                                        Case 2 : ImplicitFunction(arry(0), arry(1), "10", "25", "", "", "", "", "", "", "0", 3, e)
                                        Case 3 : ImplicitFunction(arry(0), arry(1), arry(2), "25", "", "", "", "", "", "", "0", 3, e)
                                        Case 4 : ImplicitFunction(arry(0), arry(1), arry(2), arry(3), "", "", "", "", "", "", "0", 3, e)
                                        Case 5 : ImplicitFunction(arry(0), arry(1), arry(2), arry(3), arry(4), "", "", "", "", "", "0", 3, e)
                                        Case 6 : ImplicitFunction(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "", "", "", "", "0", 3, e)
                                        Case 7 : ImplicitFunction(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "", "", "", "0", 3, e)
                                        Case 8 : ImplicitFunction(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), "", "", "0", 3, e)
                                        Case 9 : ImplicitFunction(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), "", "0", 3, e)
                                        Case 10 : ImplicitFunction(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), "0", 3, e)
                                        Case 11 : ImplicitFunction(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), 3, e)
                                        Case Else : DispContant("PlotImplicit3只接受1-11个参数", False)
                                    End Select
                                Case "pointisinpoly"
                                    Select Case n
                                        ' This shares PolyPoint with polyisok but passes the
                                        ' second argument and mode 1.
                                        Case 2 : PolyPoint(arry(0), arry(1), 1, Names(0))
                                        Case Else : DispContant("PointIsInPoly只接受2个参数", False)
                                    End Select
                                Case "pointcloud_icp"
                                    Select Case n
                                        ' From two to seven arguments are accepted. Every slot
                                        ' after the ones supplied is filled with an empty string.
                                        Case 2 : PointCloud_ICP(arry(0), arry(1), "", "", "", "", "")
                                        Case 3 : PointCloud_ICP(arry(0), arry(1), arry(2), "", "", "", "")
                                        Case 4 : PointCloud_ICP(arry(0), arry(1), arry(2), arry(3), "", "", "")
                                        Case 5 : PointCloud_ICP(arry(0), arry(1), arry(2), arry(3), arry(4), "", "")
                                        Case 6 : PointCloud_ICP(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "")
                                        Case 7 : PointCloud_ICP(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6))
                                        Case Else : DispContant("PointCloud_ICP只接受2-7个参数", False)
                                    End Select
                                Case "pgcent"
                                    Select Case n
                                        ' PgCent calls Momentofinertia with two empty middle
                                        ' arguments and the mode 2.
                                        Case 2 : Momentofinertia(arry(0), arry(1), "", "", Names(0), 2)
                                        Case Else : DispContant("PgCent只接受2个参数", False)
                                    End Select
                                Case "pluralsolveequation"
                                    ' Two or more arguments reach PluralSolveEquation with the
                                    ' whole array.
                                    If n > 1 Then
                                        PluralSolveEquation(arry)
                                    Else
                                        DispContant("PluralSolveEquation接受参数个数不低于2个", False)
                                    End If
                                Case "pluralrun"
                                    ' This label has no count check. It ignores arry and passes
                                    ' the raw context text with Names(0).
                                    PluralRun(context, Names(0))
                                Case "poissondistribution"
                                    Select Case n
                                        ' Exactly two arguments reach distributionFun with the
                                        ' PoissonDistribution_E value.
                                        Case 2 : distributionFun(arry(0), arry(1), ModuleFun.CalFunType_E.PoissonDistribution_E)
                                        Case Else : DispContant("PoissonDistribution只接受2个参数", False)
                                    End Select
                                Case "pascal"
                                    Select Case n
                                        ' Pascal shares Eye, passing an empty second argument and
                                        ' the selector 6.
                                        Case 1 : Eye(arry(0), "", 6)
                                        Case Else : DispContant("Pascal只接受1个参数", False)
                                    End Select
                                Case "playvolice"
                                    ' Counts 2 to 5 reach PlayVolice with the whole array.
                                    If n > 1 And n < 6 Then
                                        PlayVolice(arry)
                                    Else
                                        DispContant("PlayVolice只接受2-5个参数", False)
                                    End If
                                Case "planefit"
                                    Select Case n
                                        ' PlaneFit and PlaneEqu below each take exactly one
                                        ' argument.
                                        Case 1 : PlaneFit(arry(0))
                                        Case Else : DispContant("PlaneFit只接收1个参数", False)
                                    End Select
                                Case "planeequ"
                                    Select Case n
                                        Case 1 : PlaneEqu(arry(0))
                                        Case Else : DispContant("PlaneEqu只接收1个参数", False)
                                    End Select
                                Case "ping"
                                    Select Case n
                                        ' Arguments the user leaves out are sent to Ping as empty
                                        ' strings.
                                        Case 1 : Ping(arry(0), "", "")
                                        Case 2 : Ping(arry(0), arry(1), "")
                                        Case 3 : Ping(arry(0), arry(1), arry(2))
                                        Case Else : DispContant("Ping只接收1-3个参数", False)
                                    End Select
                                Case "paytaxsum"
                                    Select Case n
                                        ' One to five arguments are accepted, and any missing
                                        ' trailing argument is sent as an empty string.
                                        Case 1 : PayTaxSum(arry(0), "", "", "", "")
                                        Case 2 : PayTaxSum(arry(0), arry(1), "", "", "")
                                        Case 3 : PayTaxSum(arry(0), arry(1), arry(2), "", "")
                                        Case 4 : PayTaxSum(arry(0), arry(1), arry(2), arry(3), "")
                                        Case 5 : PayTaxSum(arry(0), arry(1), arry(2), arry(3), arry(4))
                                        Case Else : DispContant("PayTaxSum只接收1-6个参数", False)
                                    End Select
                                Case "paytax"
                                    Select Case n
                                        ' paytax and paytaxinv share PayTax with the same
                                        ' empty-string padding. Only the final Boolean differs:
                                        ' True here, False for paytaxinv.
                                        Case 1 : PayTax(arry(0), "", "", "", True)
                                        Case 2 : PayTax(arry(0), arry(1), "", "", True)
                                        Case 3 : PayTax(arry(0), arry(1), arry(2), "", True)
                                        Case 4 : PayTax(arry(0), arry(1), arry(2), arry(3), True)
                                        Case Else : DispContant("PayTax只接收1-4个参数", False)
                                    End Select
                                Case "paytaxinv"
                                    Select Case n
                                        Case 1 : PayTax(arry(0), "", "", "", False)
                                        Case 2 : PayTax(arry(0), arry(1), "", "", False)
                                        Case 3 : PayTax(arry(0), arry(1), arry(2), "", False)
                                        Case 4 : PayTax(arry(0), arry(1), arry(2), arry(3), False)
                                        Case Else : DispContant("PayTaxInv只接收1-4个参数", False)
                                    End Select
                                Case "plotmindmap"
                                    ' A new ClassMindMapApp is created on each call and shown with
                                    ' the context menu's font and this form's icon. There is no
                                    ' count check.
                                    Dim mindMap As New ClassMindMapApp
                                    mindMap.Show(ContextMenuStrip11.Font, Icon)
                                    ' e can be Nothing here, so the key-event fields are touched
                                    ' only when it exists. The keypress is then not suppressed,
                                    ' and the caret moves to the end of RichTextBox_math1.
                                    If e IsNot Nothing Then
                                        e.SuppressKeyPress = False
                                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                                    End If
                                Case "python"
                                    ' The whole argument array goes to RunPython without a count
                                    ' check.
                                    RunPython(arry)
                                Case "paraboliccylinderd"
                                    ' The three parabolic-cylinder labels check arry.Length for
                                    ' exactly 2. They call TwoParamFun and differ only in the
                                    ' ModuleFun2 value.
                                    If arry.Length <> 2 Then
                                        DispContant("ParabolicCylinderD只接收2个参数", False)
                                    Else
                                        TwoParamFun(arry(0), arry(1), ModuleFun2.APIFunType_E.ParabolicCylinderD_E)
                                    End If
                                Case "paraboliccylinderu"
                                    If arry.Length <> 2 Then
                                        DispContant("ParabolicCylinderU只接收2个参数", False)
                                    Else
                                        TwoParamFun(arry(0), arry(1), ModuleFun2.APIFunType_E.ParabolicCylinderU_E)
                                    End If
                                Case "paraboliccylinderv"
                                    If arry.Length <> 2 Then
                                        DispContant("ParabolicCylinderV只接收2个参数", False)
                                    Else
                                        TwoParamFun(arry(0), arry(1), ModuleFun2.APIFunType_E.ParabolicCylinderV_E)
                                    End If
                                Case "piecepolyinitbyopt"
                                    ' Only 3, 4 and 5 satisfy n > 2 And n < 6; other counts get the
                                    ' message.
                                    If n > 2 And n < 6 Then
                                        ' The whole array is passed, so PiecewisePolyCreateByOpt
                                        ' reads the three to five entries itself.
                                        PiecewisePolyCreateByOpt(arry)
                                    Else
                                        DispContant("PiecePolyInitByOpt只接收3-5个参数", False)
                                    End If
                                Case "piecepolyinitbyparam"
                                    Select Case n
                                        ' Exactly two arguments are passed in order.
                                        Case 2 : PiecewisePolyCreateByParam(arry(0), arry(1))
                                        Case Else : DispContant("PiecePolyInitByParam只接收2个参数", False)
                                    End Select
                                Case "piecepolycalcy"
                                    Select Case n
                                        ' The three calc labels share PiecewisePolyCalcDiffFun
                                        ' with the order 0, 1 or 2. piecepolycalcndiff instead
                                        ' takes the order from a third argument through
                                        ' PiecewisePolyCalcDiffN.
                                        Case 2 : PiecewisePolyCalcDiffFun(arry(0), arry(1), 0)
                                        Case Else : DispContant("PiecePolyCalcY只接收2个参数", False)
                                    End Select
                                Case "piecepolycalcfirstdiff"
                                    Select Case n
                                        Case 2 : PiecewisePolyCalcDiffFun(arry(0), arry(1), 1)
                                        Case Else : DispContant("PiecePolyCalcFirstDiff只接收2个参数", False)
                                    End Select
                                Case "piecepolycalcseconddiff"
                                    Select Case n
                                        Case 2 : PiecewisePolyCalcDiffFun(arry(0), arry(1), 2)
                                        Case Else : DispContant("PiecePolyCalcSecondDiff只接收2个参数", False)
                                    End Select
                                Case "piecepolycalcndiff"
                                    Select Case n
                                        Case 3 : PiecewisePolyCalcDiffN(arry(0), arry(1), arry(2))
                                        Case Else : DispContant("PiecePolyCalcNDiff只接收3个参数", False)
                                    End Select
                                Case "piecepolyshow"
                                    Select Case n
                                        ' piecepolyshow passes 1 and piecepolygetparam passes 0 to
                                        ' the same PiecewisePolyFun routine.
                                        Case 1 : PiecewisePolyFun(arry(0), 1)
                                        Case Else : DispContant("PiecePolyShow只接收1个参数", False)
                                    End Select
                                Case "piecepolygetparam"
                                    Select Case n
                                        Case 1 : PiecewisePolyFun(arry(0), 0)
                                        Case Else : DispContant("PiecePolyGetParam只接收1个参数", False)
                                    End Select
                                Case "powm"
                                    ' Exactly two arguments reach PowMatrix.
                                    If n <> 2 Then
                                        DispContant("PowM只接收2个参数", False)
                                    Else
                                        PowMatrix(arry(0), arry(1))
                                    End If
                                Case "peakvibrationcreate"
                                    Select Case n
                                        ' Every peakvibration label passes the whole array to
                                        ' mulPeakFun with its own selector: create 0, getparamsize
                                        ' 1, getparam 2, getn 3, show 4, calcexpress 5,
                                        ' calcfirstdiff 6 and calcseconddiff 7. The count each one
                                        ' demands is either 1 or 2.
                                        Case 2 : mulPeakFun(arry, 0)
                                        Case Else : DispContant("PeakVibrationCreate只接收2个参数", False)
                                    End Select
                                Case "peakvibrationgetparamsize"
                                    Select Case n
                                        Case 1 : mulPeakFun(arry, 1)
                                        Case Else : DispContant("PeakVibrationGetParamSize只接收1个参数", False)
                                    End Select
                                Case "peakvibrationgetparam"
                                    Select Case n
                                        Case 1 : mulPeakFun(arry, 2)
                                        Case Else : DispContant("PeakVibrationGetParam只接收1个参数", False)
                                    End Select
                                Case "peakvibrationgetn"
                                    Select Case n
                                        Case 1 : mulPeakFun(arry, 3)
                                        Case Else : DispContant("PeakVibrationGetN只接收1个参数", False)
                                    End Select
                                Case "peakvibrationshow"
                                    Select Case n
                                        Case 1 : mulPeakFun(arry, 4)
                                        Case Else : DispContant("PeakVibrationShow只接收1个参数", False)
                                    End Select
                                Case "peakvibrationcalcexpress"
                                    Select Case n
                                        Case 2 : mulPeakFun(arry, 5)
                                        Case Else : DispContant("PeakVibrationCalcExpress只接收2个参数", False)
                                    End Select
                                Case "peakvibrationcalcfirstdiff"
                                    Select Case n
                                        Case 2 : mulPeakFun(arry, 6)
                                        Case Else : DispContant("PeakVibrationCalcFirstDiff只接收2个参数", False)
                                    End Select
                                Case "peakvibrationcalcseconddiff"
                                    Select Case n
                                        Case 2 : mulPeakFun(arry, 7)
                                        Case Else : DispContant("PeakVibrationCalcSecondDiff只接收2个参数", False)
                                    End Select
                                ' An unknown name in this last group sets IsRun and shows no
                                ' message.
                                Case Else
                                    IsRun = True
                            End Select
        End If
    End Sub
End Class
